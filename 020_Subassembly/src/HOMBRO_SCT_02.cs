/*
 * Makes sure a compiled proxy library sits beside this assembly, then forwards calls to it through
 * reflection. The static constructor rebuilds the proxy from a text template in the application's
 * install folder when the DLL is missing or older than the template. It then loads the DLL, caches
 * handles to four methods and creates one shared proxy instance. The public methods only invoke
 * those cached handles, so every instance of this class drives the same proxy object. The static
 * constructor runs once before first use, so building and binding happen at most once per
 * application domain.
 */
using System;
using System.IO;
using System.CodeDom.Compiler;
using Microsoft.CSharp;
using System.Reflection;
using System.Windows.Forms;

namespace Subassembly
{
    class HOMBRO_SCT_02
    {
        /// <summary>
        /// Shared by all instances; it stays null if loading or binding fails, because
        /// InitializeMethods swallows every exception.
        /// </summary>
        private static object _subassemblyProxy;
        private static System.Reflection.MethodInfo _DrawMethod;
        private static System.Reflection.MethodInfo _GetLogicalNamesMethod;
        private static System.Reflection.MethodInfo _GetInputParametersMethod;
        private static System.Reflection.MethodInfo _GetOutputParametersMethod;


        static HOMBRO_SCT_02()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            string currPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string proxyDllFile = Path.Combine(currPath, "9487f83a5026480dbde1b4c7fef06adf_Proxy.dll");

            string installPath = Path.GetDirectoryName(Application.ExecutablePath);
            string tplFile = Path.Combine(installPath, "ProxyDllTemplate.tpl");

            // A rebuild happens when the DLL is absent, or when both files exist and the DLL was
            // last written before the template.
            bool regenerateProxy = false;
            if (!File.Exists(proxyDllFile))
                regenerateProxy = true;
            else if (File.Exists(tplFile))
            {
                DateTime dateProxyDll = File.GetLastWriteTime(proxyDllFile);
                DateTime dateTpl = File.GetLastWriteTime(tplFile);
                if (dateProxyDll < dateTpl)
                    regenerateProxy = true;
            }
            else
            {
                // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
            }

            if (regenerateProxy)
            {
                string fileContent = File.ReadAllText(tplFile);

                // The placeholders are replaced by plain text substitution, so any placeholder not
                // listed here stays in the source unchanged.
                string modifiedContent = fileContent.Replace("%SubassemblyClassName_Proxy%", "HOMBRO_SCT_02");
                modifiedContent = modifiedContent.Replace("%XamlFileName_Proxy%", "9487f83a5026480dbde1b4c7fef06adf");
                modifiedContent = modifiedContent.Replace("%Version_Proxy%", "13.0.613.0");

                string[] references = { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };

                // The old DLL is removed so the compiler writes a fresh file at the same path.
                if (File.Exists(proxyDllFile))
                    File.Delete(proxyDllFile);

                // A compile error throws from here and escapes the static constructor, which
                // leaves the type uninitialized.
                CompileCodes(modifiedContent, references, proxyDllFile);
            }


            // An existing proxy is bound even when no template is found.
            InitializeMethods(proxyDllFile);
        }

        /// <summary>
        /// The proxy type is looked up by full name and GetType throws if it is absent. The catch
        /// then leaves every field not yet assigned as null.
        /// </summary>
        private static void InitializeMethods(string dllFile)
        {
            try
            {
                Assembly dllAssembly = Assembly.LoadFrom(dllFile);
                Type dllType = dllAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.HOMBRO_SCT_02", true);

                // GetMethod by name alone returns null when no public method of that name exists.
                _DrawMethod = dllType.GetMethod("Draw");
                _GetLogicalNamesMethod = dllType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = dllType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = dllType.GetMethod("GetOutputParameters");

                _subassemblyProxy = Activator.CreateInstance(dllType);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// The third constructor argument asks for debug information. Any compiler error raises an
        /// exception that carries the error collection in its message.
        /// </summary>
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            CompilerParameters cp = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            cp.GenerateExecutable = false;
            using (CSharpCodeProvider provider = new CSharpCodeProvider())
            {
                CompilerResults cr = provider.CompileAssemblyFromSource(cp, sourceCodes);
                if (cr.Errors.HasErrors)
                {
                    throw new System.ApplicationException("Failed to compile assembly from source!" + cr.Errors);
                }
            }

        }

        /// <summary>
        /// Each forwarder passes no arguments and discards the return value, so the proxy's result
        /// is not visible to callers.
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
