/*
 * Compiles a proxy DLL from a text template at most once per process and loads it, then forwards
 * four calls to an instance created from it. The static constructor rebuilds the DLL when the DLL
 * is absent or older than the template, then looks up the methods by name and creates one shared
 * instance through reflection. Each public method invokes the matching looked-up method on that
 * shared instance.
 */
namespace Subassembly
{
    using System;
    using System.IO;
    using System.CodeDom.Compiler;
    using System.Windows.Forms;
    using System.Reflection;
    using Microsoft.CSharp;
    
    
    internal class SimpleTunnelOpenBottom
    {
        
        /// <summary>
        /// Created once by the static constructor and shared by every instance of this class, so
        /// all callers drive the same proxy object.
        /// </summary>
        private static object _subassemblyProxy;
        
        private static MethodInfo _DrawMethod;
        
        private static MethodInfo _GetLogicalNamesMethod;
        
        private static MethodInfo _GetInputParametersMethod;
        
        private static MethodInfo _GetOutputParametersMethod;
        
        static SimpleTunnelOpenBottom()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;
            // The DLL is written beside the executing assembly, while the template is read from
            // the application's executable folder, and these two folders can differ.
            string compileOutDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string outDLLPath = Path.Combine(compileOutDir, "036bcb4596304e9fbce62e7225479f69_Proxy.dll");
            string appDir = Path.GetDirectoryName(Application.ExecutablePath);
            string templateFile = Path.Combine(appDir, "ProxyDllTemplate.tpl");
            bool recompile = false;
            if ((!File.Exists(outDLLPath)))
            {
                recompile = true;
            }
            else if (File.Exists(templateFile))
            {
                DateTime dllWriteTime = File.GetLastWriteTime(outDLLPath);
                DateTime tplFileWriteTime = File.GetLastWriteTime(templateFile);
                // A template edited after the DLL was written forces a rebuild; for example, a DLL
                // written at 10:00 and a template saved at 10:05 gives true here.
                if ((dllWriteTime < tplFileWriteTime))
                {
                    recompile = true;
                }
            }
            else
            {
                // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
            }
            if (recompile)
            {
                string templateSourceCodes = File.ReadAllText(templateFile);
                // Replace substitutes every occurrence of each placeholder, so the template may
                // use a token more than once.
                string sourceCodes = templateSourceCodes.Replace("%SubassemblyClassName_Proxy%", "SimpleTunnelOpenBottom");
                sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "036bcb4596304e9fbce62e7225479f69");
                sourceCodes = sourceCodes.Replace("%Version_Proxy%", "12.0.842.0");
                string[] assembliesReferenced = new string[] {
                        "System.Windows.Forms.dll",
                        "Microsoft.CSharp.dll",
                        "System.dll"};
                // The old DLL is removed before compiling so that the compiler writes a fresh file
                // at the same path.
                if (File.Exists(outDLLPath))
                {
                    File.Delete(outDLLPath);
                }
                CompileCodes(sourceCodes, assembliesReferenced, outDLLPath);
            }
            InitializeMethods(outDLLPath);
        }
        
        private static void InitializeMethods(string dllFile)
        {
            try
            {
                Assembly assembly = Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw instead of returning null, and that
                // exception ends in the catch below.
                Type type = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.SimpleTunnelOpenBottom", true);
                _DrawMethod = type.GetMethod("Draw");
                _GetLogicalNamesMethod = type.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = type.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = type.GetMethod("GetOutputParameters");
                // The instance is created only after all four method lookups, so an earlier
                // failure leaves no proxy instance.
                _subassemblyProxy = Activator.CreateInstance(type);
            }
            catch (System.Exception)
            {
            }
        }
        
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The boolean asks for debug information, and setting GenerateExecutable to false
            // produces a library rather than an executable.
            CompilerParameters options = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            options.GenerateExecutable = false;
            CSharpCodeProvider cs = new CSharpCodeProvider();
            try
            {
                CompilerResults cr = cs.CompileAssemblyFromSource(options, sourceCodes);
                if (cr.Errors.HasErrors)
                {
                    // Throwing here still runs the finally block, so the code provider is disposed
                    // whether or not compilation succeeds.
                    throw new ApplicationException(("Failed to compile assembly from source!" + cr.Errors.ToString()));
                }
            }
            finally
            {
                if ((cs != null))
                {
                    ((IDisposable)(cs)).Dispose();
                }
            }
        }
        
        /// <summary>
        /// Invoke passes no arguments, so the looked-up method must take no parameters, and any
        /// value it returns is discarded.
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
