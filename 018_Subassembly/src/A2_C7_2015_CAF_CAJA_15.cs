/*
 * Gives this subassembly class its behaviour through a proxy DLL that is built at run time from a
 * source template and then called by reflection. The static constructor checks the DLL beside this
 * assembly and, when it must be rebuilt, compiles it from the template beside the host executable.
 * It then loads the DLL once. The proxy type's four methods and one instance of it sit in static
 * fields shared by all instances, and each public method forwards to its matching proxy method.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Reflection;

namespace Subassembly {
    internal class A2_C7_2015_CAF_CAJA_15 {
        private static object _subassemblyProxy;
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;

        /// <summary>
        /// A static constructor runs once, before the class is first used, so building and loading
        /// happen once for all instances.
        /// </summary>
        static A2_C7_2015_CAF_CAJA_15() {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            string executingAssemblyPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            string dllFile = Path.Combine(executingAssemblyPath, "8ae5891ef93b424ba3bd9c46902ef53c_Proxy.dll");
            string exePath = Path.GetDirectoryName(Application.ExecutablePath);
            string tplFile = Path.Combine(exePath, "ProxyDllTemplate.tpl");

            bool bShouldCreateDll = false;
            if (!File.Exists(dllFile)) {
                bShouldCreateDll = true;
            } else if (File.Exists(tplFile)) {
                DateTime dtDll = File.GetLastWriteTime(dllFile);
                DateTime dtTpl = File.GetLastWriteTime(tplFile);

                // A DLL older than the template is stale: a DLL written yesterday with a template
                // edited today leads to a rebuild.
                if (dtDll < dtTpl) {
                    bShouldCreateDll = true;
                }
            } else {
                // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
            }

            if (bShouldCreateDll) {
                // When the DLL is missing the template must exist, since ReadAllText throws
                // otherwise and the class cannot be initialised.
                string proxySourceCodes = File.ReadAllText(tplFile);
                // These replacements fill the template's placeholders so the generated code
                // carries this class name, the companion file name and the version string.
                proxySourceCodes = proxySourceCodes.Replace("%SubassemblyClassName_Proxy%", "A2_C7_2015_CAF_CAJA_15");
                proxySourceCodes = proxySourceCodes.Replace("%XamlFileName_Proxy%", "8ae5891ef93b424ba3bd9c46902ef53c");
                proxySourceCodes = proxySourceCodes.Replace("%Version_Proxy%", "10.4.497.0");

                string[] assembliesReferenced = new string[] {
                    "System.Windows.Forms.dll",
                    "Microsoft.CSharp.dll",
                    "System.dll" 
                };

                // The old DLL is removed before compiling so the compiler writes the new file at
                // the same path.
                if (File.Exists(dllFile))
                    File.Delete(dllFile);

                CompileCodes(proxySourceCodes, assembliesReferenced, dllFile);
            }

            InitializeMethods(dllFile);
        }

        private static void InitializeMethods(string dllFile) {
            Assembly assembly;

            // Any exception from loading, type lookup or instantiation is swallowed, which leaves
            // every field not yet assigned null.
            try {
                assembly = Assembly.LoadFrom(dllFile);
                // Passing true makes GetType throw when the type is absent instead of returning
                // null.
                Type ProxyType = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.A2_C7_2015_CAF_CAJA_15", true);

                // GetMethod with only a name returns null when no public method of that name
                // exists, and throws when the name is overloaded.
                _DrawMethod = ProxyType.GetMethod("Draw");
                _GetLogicalNamesMethod = ProxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = ProxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = ProxyType.GetMethod("GetOutputParameters");

                _subassemblyProxy = Activator.CreateInstance(ProxyType);
            } catch (Exception) { }
        }

        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath) {
            // The third argument asks for debug information, and the compiled assembly is written
            // to outputDLLPath.
            System.CodeDom.Compiler.CompilerParameters cp = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            cp.GenerateExecutable = false;

            using (Microsoft.CSharp.CSharpCodeProvider branch = new Microsoft.CSharp.CSharpCodeProvider()) {
                System.CodeDom.Compiler.CompilerResults cr = branch.CompileAssemblyFromSource(cp, sourceCodes);
                // Compile errors are collected in the results rather than thrown, so they are
                // checked here and turned into an exception.
                if (cr.Errors.HasErrors) {
                    throw new ApplicationException("Failed to compile assembly from source!" + cr.Errors.ToString());
                }
            }
        }

        public void Draw() {
            // A null argument array suits a proxy method that takes no parameters, and any value
            // it returns is discarded.
            _DrawMethod.Invoke(_subassemblyProxy, (object[])null);
        }

        public void GetLogicalNames() {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, (object[])null);
        }

        public void GetOutputParameters() {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, (object[])null);
        }

        public void GetInputParameters() {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, (object[])null);
        }
    }
}
