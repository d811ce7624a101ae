/*
 * Wraps a proxy assembly built at runtime. The static constructor looks for the proxy DLL beside
 * this assembly and rebuilds it from a template in the application's executable folder when the
 * DLL is missing or older than the template. It then loads the DLL and caches one proxy instance
 * plus four method handles in static fields. The public instance methods forward to those cached
 * handles with no arguments, so every A2_C7_CAF_CAJA object shares the same proxy.
 */
using System;
using System.IO;
using System.Reflection;
namespace Subassembly
{

    internal class A2_C7_CAF_CAJA
    {
        /// <summary>
        /// The single proxy instance that all forwarding calls target; it stays null if loading
        /// fails.
        /// </summary>
        private static object _subassemblyProxy; 
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;

        /// <summary>
        /// The runtime runs this once, before the first use of the class, so the proxy is ready
        /// before any forwarding call.
        /// </summary>
        static A2_C7_CAF_CAJA()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            // The proxy dll lives in the same folder as the executing assembly
            string localPluginFolder = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string proxyDllFile = System.IO.Path.Combine(localPluginFolder, "735b1ab76b124b9399526e060eb70630_Proxy.dll");

            // check the template file whether it's newer than the already generated dll file
            string executableFolder = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            string templateFile = System.IO.Path.Combine(executableFolder, "ProxyDllTemplate.tpl");
            // Example: a DLL last written at 09:00 and a template written at 10:00 trigger a
            // rebuild.
            bool needRegenerate = false;
            if (!System.IO.File.Exists(proxyDllFile))
                needRegenerate = true;
            else if (System.IO.File.Exists(templateFile))
            {
                DateTime lastModified = System.IO.File.GetLastWriteTime(proxyDllFile);
                DateTime templateLastModified = System.IO.File.GetLastWriteTime(templateFile);
                // The comparison is strict, so equal timestamps keep the existing DLL.
                if (lastModified < templateLastModified)
                    needRegenerate = true;
            }
            else
            {
                // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
            }

            if (needRegenerate)
            {
                string sourceCodes = System.IO.File.ReadAllText(templateFile);
                // Replace substitutes every occurrence of each placeholder token in the template
                // text before compiling.
                sourceCodes = sourceCodes.Replace("%SubassemblyClassName_Proxy%", "A2_C7_CAF_CAJA");
                sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "735b1ab76b124b9399526e060eb70630");
                sourceCodes = sourceCodes.Replace("%Version_Proxy%", "13.2.707.0");
                
                string[] assembliesReferenced =
                {
                    "System.Windows.Forms.dll",
                    "Microsoft.CSharp.dll",
                    "System.dll",
                };

                // The old DLL is removed first, so if compilation throws, no DLL is left and the
                // next run regenerates it.
                if (System.IO.File.Exists(proxyDllFile))
                    System.IO.File.Delete(proxyDllFile);

                CompileCodes(sourceCodes, assembliesReferenced, proxyDllFile);
            }

            InitializeMethods(proxyDllFile);
        }

        private static void InitializeMethods(string dllFile)
        {
            // Any failure is swallowed; fields assigned before the failure keep their values and
            // later ones stay null.
            try
            {
                var assembly = Assembly.LoadFrom(dllFile);
                // Passing true makes GetType throw when the type is absent, which drops into the
                // empty catch.
                Type proxyType = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.A2_C7_CAF_CAJA", true);
                _DrawMethod = proxyType.GetMethod("Draw");
                _GetLogicalNamesMethod = proxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = proxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = proxyType.GetMethod("GetOutputParameters");
                // The instance is created only after all four method lookups succeed.
                _subassemblyProxy = Activator.CreateInstance(proxyType); 
            }
            catch (Exception)
            {
            }
            
        }

        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks the compiler to include debug information in the output.
            System.CodeDom.Compiler.CompilerParameters compileParams = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            compileParams.GenerateExecutable = false;
            
            using (var csharp = new Microsoft.CSharp.CSharpCodeProvider())
            {
                System.CodeDom.Compiler.CompilerResults compilerResults = csharp.CompileAssemblyFromSource(compileParams, sourceCodes);
                // Only error-level diagnostics abort the build; warnings alone still produce the
                // DLL.
                if (compilerResults.Errors.HasErrors)
                {
                	throw new ApplicationException("Failed to compile assembly from source!" + compilerResults.Errors.ToString());
                }
            }
        }
        
        public void Draw()
        {
            // Invoke passes no arguments and discards any return value; the same pattern holds for
            // the three methods below.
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
