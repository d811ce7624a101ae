namespace Subassembly
{
    using System;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms;
    using System.CodeDom.Compiler;
    using Microsoft.CSharp;

    /// <summary>
    /// Wraps a proxy class that is compiled at runtime from a text template. The static constructor
    /// builds or loads it once per process, and each public method forwards by reflection to the
    /// proxy method of the same name.
    /// </summary>
    internal class CARRIL_5_CAPAS
    {
        /// <summary>
        /// These are shared by every instance: one proxy object and its reflected methods, set once
        /// in the static constructor.
        /// </summary>
        static object _subassemblyProxy;
        static MethodInfo _DrawMethod;
        static MethodInfo _GetLogicalNamesMethod;
        static MethodInfo _GetInputParametersMethod;
        static MethodInfo _GetOutputParametersMethod;

        static CARRIL_5_CAPAS()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            string componentDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string proxyDllFile = Path.Combine(componentDir, "17519f4b75534390bd1cfb1731c2f458_Proxy.dll");

            string clientDir = Path.GetDirectoryName(Application.ExecutablePath);
            string templateFile = Path.Combine(clientDir, "ProxyDllTemplate.tpl");
            bool bCompile = false;
            // The DLL is rebuilt when it is missing, or when the template was written after the
            // DLL was, for example when the template was edited after the last build.
            if (!File.Exists(proxyDllFile))
                bCompile = true;
            else if (File.Exists(templateFile))
            {
                DateTime compiledProxyLastModified = File.GetLastWriteTime(proxyDllFile);
                DateTime templateLastModified = File.GetLastWriteTime(templateFile);
                if (compiledProxyLastModified < templateLastModified)
                    bCompile = true;
            }
            else
            {
                // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
            }

            if (bCompile)
            {
                string codeTemplate = File.ReadAllText(templateFile);
                // The three placeholders get fixed values, so the generated class carries this
                // class's name along with this component's file name and version.
                string code = codeTemplate.Replace("%SubassemblyClassName_Proxy%", "CARRIL_5_CAPAS");
                code = code.Replace("%XamlFileName_Proxy%", "17519f4b75534390bd1cfb1731c2f458");
                code = code.Replace("%Version_Proxy%", "13.3.766.0");
                string[] referencedAssemblies = new string[] { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };
                // The stale DLL is removed before compiling, so the compiler writes to a free
                // path.
                if (File.Exists(proxyDllFile))
                    File.Delete(proxyDllFile);

                CompileCodes(code, referencedAssemblies, proxyDllFile);
            }

            // This runs whether or not a compile happened, so an up-to-date existing DLL is loaded
            // directly.
            InitializeMethods(proxyDllFile);
        }

        /// <summary>
        /// Loads the DLL and resolves the proxy type by its full name; the true argument makes a
        /// missing type throw. Any exception is swallowed, so fields not yet assigned at the point
        /// of failure stay null.
        /// </summary>
        static void InitializeMethods(string dllFile)
        {
            try
            {
                Assembly assembly = Assembly.LoadFrom(dllFile);
                Type proxyClass = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.CARRIL_5_CAPAS", true);
                _DrawMethod = proxyClass.GetMethod("Draw");
                _GetLogicalNamesMethod = proxyClass.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = proxyClass.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = proxyClass.GetMethod("GetOutputParameters");
                // The instance is created last, so it is non-null only when the type was found and
                // all four lookups ran.
                _subassemblyProxy = Activator.CreateInstance(proxyClass);
            }
            catch (Exception )
            {
            }
        }

        static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks for debug information, and turning off GenerateExecutable
            // produces a library.
            CompilerParameters parameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            parameters.GenerateExecutable = false;
            using (CSharpCodeProvider codeProvider = new CSharpCodeProvider())
            {
                CompilerResults compileResult;
                compileResult = codeProvider.CompileAssemblyFromSource(parameters, sourceCodes);

                // Only errors stop the build; warnings alone still leave the DLL in place. The
                // exception escapes the static constructor, so the runtime wraps it in a
                // TypeInitializationException.
                if( compileResult.Errors.HasErrors )
                {
                    throw new ApplicationException("Failed to compile assembly from source!" + compileResult.Errors.ToString());
                }
            }
        }

        /// <summary>
        /// Passes no arguments and discards any return value from the proxy.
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
