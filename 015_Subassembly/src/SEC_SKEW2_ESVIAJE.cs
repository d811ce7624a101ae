/*
 * Builds a proxy assembly from a text template next to the application executable, then forwards
 * calls to it through reflection. The static constructor decides whether to compile by comparing
 * file timestamps, fills three placeholders in the template, and compiles the result to a DLL
 * beside this assembly. It then loads that DLL, creates one instance of the proxy type and caches
 * four of its methods in static fields, which every instance of this class shares. The public
 * methods only invoke those cached methods with no arguments and discard any return value.
 */
using System;
using System.Reflection;
using System.IO;
using System.CodeDom.Compiler;
using Microsoft.CSharp;

namespace Subassembly
{
    internal class SEC_SKEW2_ESVIAJE
    {        
        /// <summary>
        /// The single proxy object that all four forwarding methods are invoked on.
        /// </summary>
        static private object _subassemblyProxy = null;
        static private MethodInfo _DrawMethod = null;
        static private MethodInfo _GetLogicalNamesMethod = null;
        static private MethodInfo _GetInputParametersMethod = null;
        static private MethodInfo _GetOutputParametersMethod = null;

        /// <summary>
        /// Runs once per application domain before the class is first used, so compiling and
        /// loading happen at most once per domain.
        /// </summary>
        static SEC_SKEW2_ESVIAJE()
        {
            string executingAssemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string OutputDllFile = Path.Combine(executingAssemblyPath, "9e477470dd014628a3609432419c015f_Proxy.dll");
            string applicationRootPath = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            string ProxyDllTemplateFile = Path.Combine(applicationRootPath, "ProxyDllTemplate.tpl");
            
            bool mustCompileAssembly = false;

            // Compile when the DLL is missing; otherwise compile only when the template is
            // strictly newer. For example, a DLL written at 10:00 and a template written at 10:05
            // give 10:00 < 10:05, so the DLL is rebuilt, while equal times keep the existing DLL.
            if (!File.Exists(OutputDllFile))
            {
                mustCompileAssembly = true;
            }
            else
            {
                // if the template file exists and it's newer than the Output Dll file we must to recompile
                if (File.Exists(ProxyDllTemplateFile))
                {                
                    DateTime outDll_LastWrite_Date = File.GetLastWriteTime(OutputDllFile);
                    DateTime templateCodeFile_LastWrite_Date = File.GetLastWriteTime(ProxyDllTemplateFile);
                
                    if (outDll_LastWrite_Date < templateCodeFile_LastWrite_Date)
                        mustCompileAssembly = true;
                }
                else
                {
                    // This means that we are already running the installed version - no need to recompile
                }
            }

            if (mustCompileAssembly)
            {
                string proxyDllTemplateCode = File.ReadAllText(ProxyDllTemplateFile);
                
                // Each Replace swaps every occurrence of its placeholder, and each call works on
                // the previous call's result.
                string applicationClassSourceCode = proxyDllTemplateCode.Replace("%SubassemblyClassName_Proxy%", "SEC_SKEW2_ESVIAJE");
                applicationClassSourceCode = applicationClassSourceCode.Replace("%XamlFileName_Proxy%", "9e477470dd014628a3609432419c015f");
                applicationClassSourceCode = applicationClassSourceCode.Replace("%Version_Proxy%", "13.3.766.0");

                string[] referencedAssembliesPath = { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll"}; // System.Windows.Forms is necessary to call "Application" object
                
                // Deletes the old DLL so the compiler writes a fresh file at the same path.
                if (File.Exists(OutputDllFile))
                    File.Delete(OutputDllFile);
                                
                CompileCodes(applicationClassSourceCode, referencedAssembliesPath, OutputDllFile);
            }

            // Runs whether or not a compile happened, so an existing DLL is loaded as it is.
            InitializeMethods(OutputDllFile);
        }

        static private void InitializeMethods(string dllFile)
        {            
            try
            {
                Assembly objAssembly = Assembly.LoadFrom(dllFile);
                // The type name must match the one the template produces; throwOnError makes a
                // missing type raise an exception instead of returning null.
                Type objType = objAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.SEC_SKEW2_ESVIAJE", throwOnError: true);
                // GetMethod with only a name searches public members and returns null when nothing
                // matches.
                _DrawMethod = objType.GetMethod("Draw");
                _GetLogicalNamesMethod = objType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = objType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = objType.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(objType);
            }
            catch (Exception)
            {
            }
        }

        static private void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks for debug information, and GenerateExecutable set to false
            // makes the output a library.
            CompilerParameters compilerParams = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            compilerParams.GenerateExecutable = false;

            using (CSharpCodeProvider provider = new CSharpCodeProvider())
            {
                // Compile the source code
                CompilerResults results = provider.CompileAssemblyFromSource(compilerParams, sourceCodes);

                // Any compile error throws, and because this runs inside the static constructor,
                // the class's type initialization fails.
                if (results.Errors.HasErrors)
                {
                    throw new ApplicationException("Failed to compile assembly from source!" + results.Errors.ToString());
                }
            }
        }

        /// <summary>
        /// This class holds no state of its own, so every instance forwards to the same shared
        /// proxy object.
        /// </summary>
        public void Draw()
        {
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }
        public void GetLogicalNames()
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }
        public void GetOutputParameters()
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }
        public void GetInputParameters()
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }
    }
}
