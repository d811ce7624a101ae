/*
 * Builds, when needed, a proxy DLL beside this assembly by filling placeholders in a text template
 * from the host executable's folder and compiling it with the C# code provider, then loads it and
 * forwards calls to it by reflection. The static constructor decides whether to rebuild, compiles
 * through CompileCodes, and then runs InitializeMethods, which fills the shared static fields
 * holding the proxy instance and four MethodInfo objects. The public methods only invoke those
 * cached methods on the one shared proxy object, so every instance of this class uses the same
 * proxy.
 */
using System;
using System.Reflection;
using System.IO;
using System.CodeDom.Compiler;
using Microsoft.CSharp;
using System.Windows.Forms;

namespace Subassembly
{
    internal class HOMBRO_SCT_01_SUBR
    {
        /// <summary>
        /// Single proxy object shared by all instances; it stays null if loading or creating it
        /// fails.
        /// </summary>
        private static object _subassemblyProxy;
        /// <summary>
        /// GetMethod fills these by name and returns null when the proxy type has no public method
        /// of that name.
        /// </summary>
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;
        static HOMBRO_SCT_01_SUBR()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;
            // The DLL is looked for beside this assembly, while the template is looked for beside
            // the host executable, so the two folders can differ.
            string thisAssemblyDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string dllPathName = Path.Combine(thisAssemblyDirectory, "6e1f900d062e443d85dd86f4f7df60e3_Proxy.dll");
            string exeDirectory = Path.GetDirectoryName(Application.ExecutablePath);
            string templateFileName = Path.Combine(exeDirectory, "ProxyDllTemplate.tpl");
            // A rebuild happens when the DLL is missing, or when the template was written later
            // than the DLL, since then dllLastWriteTime < templateLastWriteTime.
            bool proceedToCompile = false;
            if (!File.Exists(dllPathName))
                proceedToCompile = true;
            else
            {
                if (File.Exists(templateFileName))
                {
                    DateTime dllLastWriteTime = File.GetLastWriteTime(dllPathName);
                    DateTime templateLastWriteTime = File.GetLastWriteTime(templateFileName);
                    if (dllLastWriteTime < templateLastWriteTime)
                        proceedToCompile = true;
                }
                else
                {
                    // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
                }
            }
            if (proceedToCompile)
            {
                string sourceCodes = File.ReadAllText(templateFileName);
                // The class name placeholder gets HOMBRO_SCT_01_SUBR, the same class name
                // InitializeMethods later asks for.
                sourceCodes = sourceCodes.Replace("%SubassemblyClassName_Proxy%", "HOMBRO_SCT_01_SUBR");
                sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "6e1f900d062e443d85dd86f4f7df60e3");
                sourceCodes = sourceCodes.Replace("%Version_Proxy%", "13.3.766.0");
                string[] assembliesReferenced = new string[] { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };
                // Removing the old DLL first means that if compiling throws, no earlier DLL is
                // left to be loaded.
                if (File.Exists(dllPathName))
                    File.Delete(dllPathName);
                // A compile error throws ApplicationException here, inside the static constructor,
                // so InitializeMethods is not reached.
                CompileCodes(sourceCodes, assembliesReferenced, dllPathName);
            }
            InitializeMethods(dllPathName);
        }
        private static void InitializeMethods(string dllFile)
        {
            // Any failure in loading, type lookup, method lookup or instance creation is
            // swallowed, leaving the fields not yet set as null.
            try
            {
                Assembly assemblyFromProxyDll = Assembly.LoadFrom(dllFile);
                // The true argument makes a missing type throw, which the catch below absorbs.
                Type subassemblyClassFromProxyDll = assemblyFromProxyDll.GetType("Autodesk.SubassemblyComposer.CivilRuntime.HOMBRO_SCT_01_SUBR", true);
                _DrawMethod = subassemblyClassFromProxyDll.GetMethod("Draw");
                _GetLogicalNamesMethod = subassemblyClassFromProxyDll.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = subassemblyClassFromProxyDll.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = subassemblyClassFromProxyDll.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(subassemblyClassFromProxyDll);
            }
            catch (Exception)
            {
            }
        }
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument requests debug information, and GenerateExecutable false makes
            // the output a class library at outputDLLPath.
            CompilerParameters createDllParameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            createDllParameters.GenerateExecutable = false;
            using (CSharpCodeProvider csProvider = new CSharpCodeProvider())
            {
                CompilerResults compilerResult = csProvider.CompileAssemblyFromSource(createDllParameters, new string[] { sourceCodes });
                if (compilerResult.Errors.HasErrors)
                {
                    string errorText = string.Empty;
                    // Every error is appended on its own line, so the exception message lists them
                    // all.
                    foreach (CompilerError error in compilerResult.Errors)
                        errorText += Environment.NewLine + error.ToString();
                    throw new System.ApplicationException("Failed to compile assembly from source!" + errorText);
                }
            }
        }
        public void Draw()
        {
            // The proxy method is called with no arguments on the shared instance, and its return
            // value is discarded.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }
        public void GetLogicalNames( )
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }
        public void GetOutputParameters( )
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }
        public void GetInputParameters( )
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }
    }
}
