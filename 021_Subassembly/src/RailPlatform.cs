/*
 * Builds, caches and loads a proxy assembly at run time, then forwards calls to it by reflection.
 * The static constructor compiles the proxy from a text template in the application's executable
 * folder when the proxy DLL beside this assembly is missing or older than the template, and then
 * loads it. The method handles and the single proxy instance live in static fields shared by every
 * RailPlatform object, so all four public methods reach the same proxy object.
 */
namespace Subassembly
{
    using System;
    using System.IO;
    using System.Windows.Forms;
    using System.Reflection;
    using System.CodeDom.Compiler;
    using Microsoft.CSharp;

    internal class RailPlatform 
    {
        /// <summary>
        /// The one proxy instance shared by all RailPlatform objects; it stays null if loading
        /// fails.
        /// </summary>
        private static Object _subassemblyProxy;
        /// <summary>
        /// Handles to the proxy's public methods, set by InitializeMethods; each stays null if the
        /// assembly or the named method cannot be found.
        /// </summary>
        private static System.Reflection.MethodInfo _DrawMethod;
        private static System.Reflection.MethodInfo _GetLogicalNamesMethod;
        private static System.Reflection.MethodInfo _GetInputParametersMethod;
        private static System.Reflection.MethodInfo _GetOutputParametersMethod;

            #region-- General (fixed)
            static RailPlatform()
            {
                _subassemblyProxy = null;
                _DrawMethod = null;
                _GetLogicalNamesMethod = null;
                _GetInputParametersMethod = null;
                _GetOutputParametersMethod = null;
                
                // The proxy DLL is looked for beside this assembly, while the template comes from
                // the host executable's folder, so the two folders can differ.
                string executingDLLDir = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
                string dllFile = Path.Combine(executingDLLDir, "f0421fc6bf51476a84133b279d4d1937_Proxy.dll");
                string applicationExeDir = Path.GetDirectoryName(Application.ExecutablePath);
                string templateFile = Path.Combine(applicationExeDir, "ProxyDllTemplate.tpl");

                bool bNeedToRecompileProxyDll = false;
                if (false == File.Exists(dllFile))
                {
                    bNeedToRecompileProxyDll = true;
                }
                else
                {
                    if (File.Exists(templateFile))
                    {
                        DateTime proxydllLastTime = File.GetLastWriteTime(dllFile);
                        DateTime templateFileLastTime = File.GetLastWriteTime(templateFile);
                        // Rebuild when the template was written after the DLL, e.g. a DLL written
                        // at 09:00 and a template saved at 10:00 force recompilation.
                        if (proxydllLastTime < templateFileLastTime)
                        {
                            bNeedToRecompileProxyDll = true;
                        }
                    }
                    else
                    {
                        // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
                    }
                }
                if (bNeedToRecompileProxyDll)
                {
                    // Reached when the DLL is missing or stale; if the template is also absent,
                    // ReadAllText throws and the exception leaves the static constructor.
                    string sourceCodeTemplate = File.ReadAllText(templateFile);

                    // Fills the template's placeholders with this class name, the proxy file's
                    // base name and a version string.
                    string sourceCodes = sourceCodeTemplate.Replace("%SubassemblyClassName_Proxy%", "RailPlatform");
                    sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "f0421fc6bf51476a84133b279d4d1937");
                    sourceCodes = sourceCodes.Replace("%Version_Proxy%", "12.0.842.0");

                    string[] assembliesReferenced = new string[] { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };
                    
                    // Deleting first means a failed compile leaves no stale proxy behind, so the
                    // next load attempts the build again.
                    if (File.Exists(dllFile))
                        File.Delete(dllFile);

                    CompileCodes(sourceCodes, assembliesReferenced, dllFile);
                }
                
                InitializeMethods(dllFile);
            }
            
            /// <summary>
            /// Loads the proxy assembly and resolves its type by full name; any exception is
            /// swallowed, leaving every field not yet assigned as null.
            /// </summary>
            private static void InitializeMethods(string dllFile)
            {
                try
                {
                    Assembly assem = Assembly.LoadFrom(dllFile);
                    // Passing true makes GetType throw when the type is absent, and the catch
                    // below absorbs that exception.
                    Type type = assem.GetType("Autodesk.SubassemblyComposer.CivilRuntime.RailPlatform", true);

                    _DrawMethod = type.GetMethod("Draw");
                    _GetLogicalNamesMethod = type.GetMethod("GetLogicalNames");
                    _GetInputParametersMethod = type.GetMethod("GetInputParameters");
                    _GetOutputParametersMethod = type.GetMethod("GetOutputParameters");
                    // Created last, so the instance is set only after all four lookups have run;
                    // this needs a public parameterless constructor.
                    _subassemblyProxy = Activator.CreateInstance(type);
                }
                catch (Exception)
                {
                }
            }
            
            /// <summary>
            /// Compiles the source into a DLL at outputDLLPath with debug information, and throws
            /// ApplicationException when the compiler reports errors, which propagates out of the
            /// static constructor.
            /// </summary>
            static private void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
            {
                CompilerParameters parameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
                parameters.GenerateExecutable = false;
                CSharpCodeProvider codeProvider = new CSharpCodeProvider();

                try
                {
                    CompilerResults results = codeProvider.CompileAssemblyFromSource(parameters, sourceCodes);
                    if (results.Errors.HasErrors)
                    {
                        throw new ApplicationException("Failed to compile assembly from source!" + results.Errors.ToString());
                    }
                }
                finally
                {
                    if (codeProvider != null)
                        codeProvider.Dispose();
                }
            }
            #endregion

            #region-- As below, user-implemented and specific for each sub-assembly
            /// <summary>
            /// Each public method calls the proxy's method of the same name with no arguments and
            /// discards any return value.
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
            #endregion

    }
}
