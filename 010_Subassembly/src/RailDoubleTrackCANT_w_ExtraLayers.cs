/*
 * Builds a proxy DLL beside the executing assembly from a text template found next to the host
 * executable, loads it by reflection and forwards calls to it. The static constructor compiles
 * only when the DLL is missing or was last written before the template. Before compiling, it fills
 * the template's placeholders with fixed values. It then looks up four methods on the generated
 * type and creates one shared instance, which every instance of this class calls through the
 * static fields.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace Subassembly
{
    internal class RailDoubleTrackCANT_w_ExtraLayers
    {
        /// <summary>
        /// Shared by all instances of this class and set last in InitializeMethods, so it stays
        /// null if any earlier loading step throws.
        /// </summary>
        static object _subassemblyProxy;
        static MethodInfo _DrawMethod;
        static MethodInfo _GetLogicalNamesMethod;
        static MethodInfo _GetInputParametersMethod;
        static MethodInfo _GetOutputParametersMethod;
        static RailDoubleTrackCANT_w_ExtraLayers()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            string executingDLLPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string xamlGeneratedProxyDllPath = Path.Combine(executingDLLPath, "65af9fc08bfa4f1c90c7ad37be30bb58_Proxy.dll");
            // The template is looked up next to the host executable, not next to this DLL, so the
            // two paths can name different folders.
            string templatePath = Path.GetDirectoryName(Application.ExecutablePath);
            templatePath = Path.Combine(templatePath, "ProxyDllTemplate.tpl");

            bool needToCompile = false;

            //Do we have the generated proxy DLL?
            if (!File.Exists(xamlGeneratedProxyDllPath))
            {
                needToCompile = true;
            }
            else
            {
                //Is the generated proxy DLL old than the template? if yes, it need to rebuilt
                if (File.Exists(templatePath))
                {
                    DateTime dllLastModified = File.GetLastWriteTime(xamlGeneratedProxyDllPath);
                    DateTime templateLastModified = File.GetLastWriteTime(templatePath);
                    // A DLL written before the template's last edit is rebuilt, while equal
                    // timestamps keep the existing DLL.
                    if (dllLastModified < templateLastModified)
                    {
                        needToCompile = true;
                    }
                }
                else
                {
                    // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
                }
            }

            if (needToCompile)
            {
                string codeTemplate = File.ReadAllText(templatePath);
                // Replace substitutes every occurrence of each placeholder, and a placeholder
                // absent from the template leaves the text unchanged.
                string codeToCompile = codeTemplate.Replace("%SubassemblyClassName_Proxy%", "RailDoubleTrackCANT_w_ExtraLayers");
                codeToCompile = codeToCompile.Replace("%XamlFileName_Proxy%", "65af9fc08bfa4f1c90c7ad37be30bb58");
                codeToCompile = codeToCompile.Replace("%Version_Proxy%", "12.0.842.0");
                string[] dllsReferenced = new string[] { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };

                // Deleting first means that when compilation throws, no outdated DLL is left, so
                // the next attempt compiles again instead of loading the old file.
                if (File.Exists(xamlGeneratedProxyDllPath))
                {
                    File.Delete(xamlGeneratedProxyDllPath);
                }
                CompileCodes(codeToCompile, dllsReferenced, xamlGeneratedProxyDllPath);
            }

            InitializeMethods(xamlGeneratedProxyDllPath);
        }

        static private void InitializeMethods(string dllFile)
        {
            // Any exception is swallowed, so fields assigned before the failure keep their values
            // and the rest stay null.
            try
            {
                Assembly subassemblyAssembly = Assembly.LoadFrom(dllFile);
                // Passing true makes GetType throw when the type is absent, and the catch below
                // absorbs that.
                Type subassemblyType = subassemblyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.RailDoubleTrackCANT_w_ExtraLayers", true);
                _DrawMethod = subassemblyType.GetMethod("Draw");
                _GetLogicalNamesMethod = subassemblyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = subassemblyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = subassemblyType.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(subassemblyType);
            }
            catch (Exception)
            {
            }
        }

        static private void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument requests debug information, and GenerateExecutable set to false
            // makes the output a class library at outputDLLPath.
            System.CodeDom.Compiler.CompilerParameters compilerParameters = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            compilerParameters.GenerateExecutable = false;
            using (Microsoft.CSharp.CSharpCodeProvider cSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider())
            {
                System.CodeDom.Compiler.CompilerResults results = cSharpCodeProvider.CompileAssemblyFromSource(compilerParameters, sourceCodes);
                if (results.Errors.HasErrors)
                {
                    // Thrown from within the static constructor, this reaches callers as a
                    // TypeInitializationException when the class is first used.
                    throw new ApplicationException("Failed to compile assembly from source!" + results.Errors.ToString());
                }
            }
        }

        public void Draw()
        {
            // Invoked with no arguments, so the proxy's Draw must take no parameters, and any
            // value it returns is discarded.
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
