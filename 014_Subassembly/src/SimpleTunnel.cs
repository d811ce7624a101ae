using System;
using System.Windows.Forms;
using System.IO;
using System.Linq;
using Autodesk.Civil;
using Autodesk.Civil.DatabaseServices;

namespace Subassembly
{
    internal class SimpleTunnel
    {
        private static object _subassemblyProxy;
        private static System.Reflection.MethodInfo _DrawMethod = null;
        private static System.Reflection.MethodInfo _GetLogicalNamesMethod = null;
        private static System.Reflection.MethodInfo _GetInputParametersMethod = null;
        private static System.Reflection.MethodInfo _GetOutputParametersMethod = null;

        static SimpleTunnel()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            var assemblyLocation = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            var dllFile = Path.Combine(assemblyLocation, "8de64887921840fdb7988e35010ad351_Proxy.dll");
            // The template is looked up beside the host executable, while the DLL is written
            // beside this assembly; the two folders may differ.
            var templateFileLocation = Path.GetDirectoryName(Application.ExecutablePath);
            var templateFile = Path.Combine(templateFileLocation, "ProxyDllTemplate.tpl");

            // If Target DLL does not exist or old DLL is out-of-date, compile DLL with codes retrieved from template file(.tpl) directly
            bool needToRebuild = false;
            if (!File.Exists(dllFile))
                needToRebuild = true;
            else
            {
                // If proxy DLL gets older than template file(.tpl), it has potential risk to be out-of-sync which one should rebuild DLL
                if (File.Exists(templateFile))
                {
                    // Reached only when both files exist.
                    DateTime dllLastTimestamp = File.GetLastWriteTime(dllFile);
                    DateTime templateFileLastTimestamp = File.GetLastWriteTime(templateFile);
                    // Strictly older triggers a rebuild; equal timestamps keep the existing DLL.
                    if (dllLastTimestamp < templateFileLastTimestamp)
                        needToRebuild = true;
                }
                else
                {
                    // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
                }
            }

            if (needToRebuild)
            {
                //build n load proxy dll final
                var sourceCodes = File.ReadAllText(templateFile);
                // The template is plain text with placeholders; each Replace fills every
                // occurrence, and an absent token is left untouched.
                sourceCodes = sourceCodes.Replace("%SubassemblyClassName_Proxy%", "SimpleTunnel");
                sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "8de64887921840fdb7988e35010ad351");
                sourceCodes = sourceCodes.Replace("%Version_Proxy%", "12.0.842.0");

                string[] assembliesReferenced = new string[] { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };

                // If the assembily had been loaded already to appdomain cannot be replaced forcefully. so we need to restart AutoCAD
                if (File.Exists(dllFile))
                    File.Delete(dllFile);

                // A compile error throws out of the static constructor, so the type fails to
                // initialize and every later use of SimpleTunnel throws.
                CompileCodes(sourceCodes, assembliesReferenced, dllFile);
            }

            //Initialize Methods no matter if subassembly proxy code had been loaded or not!for the case the template DLL not newer
            InitializeMethods(dllFile);
        }

        /// <summary>
        /// Any load, lookup or creation failure is swallowed, leaving the affected fields null.
        /// </summary>
        private static void InitializeMethods(string dllFile)
        {
            // Initialize all method references
            try
            {
                var assembly = System.Reflection.Assembly.LoadFrom(dllFile);
                // The throwOnError flag makes a missing type raise inside the try, so every field
                // stays null rather than only some being set.
                var type = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.SimpleTunnel", true);
                _DrawMethod = type.GetMethod("Draw");
                _GetLogicalNamesMethod = type.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = type.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = type.GetMethod("GetOutputParameters");
                // Created last, so a non-null instance implies all four method lookups already
                // ran; a lookup may still be null if the name is absent.
                _subassemblyProxy = Activator.CreateInstance(type);
            }
            catch(Exception) { }
        }

        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument requests debug information; the output path decides where the DLL
            // and its symbol file land.
            System.CodeDom.Compiler.CompilerParameters parameters = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            parameters.GenerateExecutable = false;

            using (Microsoft.CSharp.CSharpCodeProvider csCompiler = new Microsoft.CSharp.CSharpCodeProvider())
            {
                System.CodeDom.Compiler.CompilerResults results = csCompiler.CompileAssemblyFromSource(parameters, sourceCodes);
                if (results.Errors.HasErrors)
                {
                    throw new ApplicationException("Failed to compile assembly from source!" + results.Errors.ToString());
                }
            }
        }

        public void Draw()
        {
            // If initialization stopped early, the method field is null and this throws
            // NullReferenceException; exceptions from the target arrive wrapped in
            // TargetInvocationException.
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
