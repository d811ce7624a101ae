namespace Subassembly
{
    using System;
    using System.Reflection;
    using System.IO;

    internal class HOMB_5_CAPAS_Cu_AFIN_SUBR
    {
        private static Object _subassemblyProxy = null;
        private static MethodInfo _DrawMethod = null;
        private static MethodInfo _GetLogicalNamesMethod = null;
        private static MethodInfo _GetInputParametersMethod = null;
        private static MethodInfo _GetOutputParametersMethod = null;

        /// <summary>
        /// Runs once, before first use of the type; if the proxy dll is missing and the template is
        /// absent too, it is compiled from the template, and if the dll exists but the template is
        /// absent, the existing dll is loaded as it is.
        /// </summary>
        static HOMB_5_CAPAS_Cu_AFIN_SUBR()
        {
            //Locate the proxy DLL
            String executingAssemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            String proxyDLLFile = Path.Combine(executingAssemblyPath, "3dba590acf3748af91882a97060b4d72_Proxy.dll");

            String proxyCodeFileTemplate = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            proxyCodeFileTemplate = Path.Combine(proxyCodeFileTemplate, "ProxyDllTemplate.tpl");
            //test if we need to use out template file to generate the proxy dll
            bool needToGenerateFromTemplate = false;
            if (!File.Exists(proxyDLLFile))
            {//first time run
                needToGenerateFromTemplate = true;
            }
            else if (File.Exists(proxyCodeFileTemplate))
            {//test if the update time is newer than proxyDLLFile
                DateTime proxyDLLFileModifyTime = File.GetLastWriteTime(proxyDLLFile);
                DateTime templateProxyFileModifyTime = File.GetLastWriteTime(proxyCodeFileTemplate);
                // Compares write times only: a template newer than the dll forces a rebuild; an
                // equal time keeps the existing dll.
                if (proxyDLLFileModifyTime < templateProxyFileModifyTime)
                {//a new version of civil3d install
                    needToGenerateFromTemplate = true;
                }
            }
            else
            {
                // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
            }

            //If the proxy DLL does not exist or is outdated, we need to generate it by CodeDom.
            if (needToGenerateFromTemplate)
            {
                String proxyCodes = File.ReadAllText(proxyCodeFileTemplate);
                // Placeholders are replaced as literal text, so the template must contain them
                // spelled exactly so; an unmatched placeholder stays in the source and the compile
                // will likely fail.
                proxyCodes = proxyCodes.Replace("%SubassemblyClassName_Proxy%", "HOMB_5_CAPAS_Cu_AFIN_SUBR");
                proxyCodes = proxyCodes.Replace("%XamlFileName_Proxy%", "3dba590acf3748af91882a97060b4d72");
                proxyCodes = proxyCodes.Replace("%Version_Proxy%", "13.3.766.0");

                //Prepare parameters to compile the proxy DLL
                String[] assembliesReferenced = new [] { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };
                // The old dll is removed first so a failed compile leaves no stale proxy; the next
                // load then sees no file and retries generation.
                if (File.Exists(proxyDLLFile))
                    File.Delete(proxyDLLFile);

                // A compile error throws out of the static constructor, so the type becomes
                // unusable for the rest of the process.
                CompileCodes(proxyCodes, assembliesReferenced, proxyDLLFile);
            }
            //After the proxy DLL is ready, we can load it.
            InitializeMethods(proxyDLLFile);
        }

        static private void InitializeMethods(String dllFile)
        {
            // Any load or lookup failure is swallowed, leaving later fields null; a missing method
            // name yields null without throwing, so the failure only shows when that wrapper is
            // called.
            try
            {
                Assembly proxyAssembly = Assembly.LoadFrom(dllFile);
                // The second argument makes a missing type throw rather than return null, which
                // the catch then absorbs.
                Type subassemblyType = proxyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.HOMB_5_CAPAS_Cu_AFIN_SUBR", true);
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

        static private void CompileCodes(String sourceCodes, String[] assembliesReferenced, String outputDLLPath)
        {
            // The third argument asks the compiler to include debug information.
            System.CodeDom.Compiler.CompilerParameters compilParam = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            compilParam.GenerateExecutable = false;

            using (Microsoft.CSharp.CSharpCodeProvider s_provider = new Microsoft.CSharp.CSharpCodeProvider())
            {
                System.CodeDom.Compiler.CompilerResults s_result = s_provider.CompileAssemblyFromSource(compilParam, sourceCodes);
                if (s_result.Errors.HasErrors)
                    throw new ApplicationException("Failed to compile assembly from source!" + s_result.Errors.ToString());
            }
        }

        /// <summary>
        ///Codes in subassebmly's Draw method will be called
        ///It will re-draw the subassembly in Civil 3D
        /// </summary>
        public void Draw()
        {
            // All wrappers invoke with no arguments, so the proxy methods must take none;
            // exceptions from the proxy arrive wrapped in TargetInvocationException.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }
    
        /// <summary>
        ///This method will call the proxy for the logical name for the points which are used to 
        ///connect to corridors.
        /// </summary>
        public void GetLogicalNames()
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        ///This method will be called when Civil 3D need the output parameter value list.
        ///The output parameter name list should be defined in the parameter definition file.
        ///We only implement it in the proxy.
        /// </summary>
        public void GetOutputParameters()
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        ///This method will be called when Civil 3D need the input parameter value list. 
        ///The parameter list should be defined in the parameters definition file.
        ///We only implement it in the proxy.
        /// </summary>
        public void GetInputParameters()
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }
    }
}
