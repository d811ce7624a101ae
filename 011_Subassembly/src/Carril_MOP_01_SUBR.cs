/*
 * Forwards four calls to an instance of a same-named class that is loaded by reflection from a
 * proxy DLL beside the running assembly. The static constructor runs once, before first use. It
 * compiles that DLL from a text template in the application's folder when the DLL is missing or
 * older than the template, and fills in three placeholders. It then loads the type, caches four
 * MethodInfo objects and creates one proxy instance. Every instance of this class invokes on that
 * shared static state.
 */
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.CSharp;

namespace Subassembly
{
    internal class Carril_MOP_01_SUBR
    {
        /// <summary>
        /// The single proxy instance shared by all instances; it is created only after every method
        /// lookup succeeds.
        /// </summary>
        private static Object _subassemblyProxy = null;
        private static MethodInfo _DrawMethod = null;
        private static MethodInfo _GetLogicalNamesMethod = null;
        private static MethodInfo _GetInputParametersMethod = null;
        private static MethodInfo _GetOutputParametersMethod = null;
        static Carril_MOP_01_SUBR()
        {
            string asmDllFilePath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string subassemblyProxyDllFile = Path.Combine(asmDllFilePath, "e2aa586489f941229e005ec1395f0f42_Proxy.dll");

            string proxyTemplateFilePath = Path.GetDirectoryName(Application.ExecutablePath);
            string proxyTemplateFilePathName = Path.Combine(proxyTemplateFilePath, "ProxyDllTemplate.tpl");

            // Example: if the DLL was last written earlier than the template, dllTime < tplTime
            // holds and the DLL is rebuilt.
            bool needToCompile = false;
            if (!File.Exists(subassemblyProxyDllFile)) { needToCompile = true; }
            else if (File.Exists(proxyTemplateFilePathName))
            {
                DateTime dllTime = File.GetLastWriteTime(subassemblyProxyDllFile);
                DateTime tplTime = File.GetLastWriteTime(proxyTemplateFilePathName);

                if (dllTime < tplTime) { needToCompile = true; }
            }
            else
            {
                // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
            }

            if (needToCompile)
            {
                string srcTxt = File.ReadAllText(proxyTemplateFilePathName);
                string code = srcTxt.Replace("%SubassemblyClassName_Proxy%", "Carril_MOP_01_SUBR");
                code = code.Replace("%XamlFileName_Proxy%", "e2aa586489f941229e005ec1395f0f42");
                code = code.Replace("%Version_Proxy%", "13.3.766.0");
                string[] dlls = { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };

                // The old DLL is deleted so that the compiler writes a fresh file at the same
                // path.
                if (File.Exists(subassemblyProxyDllFile))
                    File.Delete(subassemblyProxyDllFile);

                CompileCodes(code, dlls, subassemblyProxyDllFile);
            }

            InitializeMethods(subassemblyProxyDllFile);
        }

        private static void InitializeMethods(string dllFile)
        {
            try
            {
                Assembly asm = Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw, so control goes straight to the catch
                // and no proxy is created.
                Type myClass = asm.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Carril_MOP_01_SUBR", true);

                _DrawMethod = myClass.GetMethod("Draw");
                _GetLogicalNamesMethod = myClass.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = myClass.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = myClass.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(myClass);
            }
            catch (Exception) { }
        }

        private static void CompileCodes(
            string sourceCodes,
            string[] assembliesReferenced,
            string outputDLLPath)
        {
            // The third argument asks for debug information, and the assembly is written to
            // outputDLLPath.
            CompilerParameters paras = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            paras.GenerateExecutable = false;
            using (CSharpCodeProvider codeProvider = new CSharpCodeProvider())
            {
                CompilerResults results = codeProvider.CompileAssemblyFromSource(paras, new String[] { sourceCodes });
                if (results.Errors.HasErrors)
                {
                    // Because this runs inside the static constructor, the exception reaches
                    // callers wrapped in a TypeInitializationException.
                    throw new ApplicationException("Failed to compile assembly from source!" + results.Errors.ToString());
                }
            }
        }

        public void Draw()
        {
            // A null argument array matches a parameterless proxy method, and the return value is
            // discarded.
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
