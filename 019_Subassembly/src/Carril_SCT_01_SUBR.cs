namespace Subassembly
{
    using System;
    using System.CodeDom.Compiler;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms;
    using Microsoft.CSharp;

    /// <summary>
    /// Auto generated code for defining the subassembly class Carril_SCT_01_SUBR - DO NOT MODIFY!!
    /// </summary>
    internal class Carril_SCT_01_SUBR
    {
        /// <summary>
        /// It is to store an instance of the subassembly class
        /// </summary>
        private static object _subassemblyProxy;

        /// <summary>
        /// It is to store MethodInfo of method Draw()
        /// </summary>
        private static MethodInfo _DrawMethod;

        /// <summary>
        /// It is to store MethodInfo of method GetLogicalNames()
        /// </summary>
        private static MethodInfo _GetLogicalNamesMethod;

        /// <summary>
        /// It is to store MethodInfo of method GetInputParameters()
        /// </summary>
        private static MethodInfo _GetInputParametersMethod;

        /// <summary>
        /// It is to store MethodInfo of method GetOutputParameters()
        /// </summary>
        private static MethodInfo _GetOutputParametersMethod;


        /// <summary>
        /// Each call to the type initializer runs at most once per application domain, so the
        /// check, the rebuild and the loading happen a single time.
        /// </summary>
        static Carril_SCT_01_SUBR()
        {
           _subassemblyProxy = null;

           _DrawMethod = null;

           _GetLogicalNamesMethod = null;

           _GetInputParametersMethod = null;

           _GetOutputParametersMethod = null;

           //Below section will ensure a proxy dll is compiled first
           string currentLocation = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
           string proxyDLLFile = Path.Combine(currentLocation, "577380817bbd4be5947120973e7c858c_Proxy.dll");

           string exeFolder = Path.GetDirectoryName(Application.ExecutablePath);
           // The template comes from the host executable's folder, whereas the DLL is written
           // beside this assembly, so the two folders can differ.
           string templateFile = Path.Combine(exeFolder, "ProxyDllTemplate.tpl");

           bool shouldCompile = false;

           // A missing DLL is always built, provided the template exists; if the template is also
           // absent, File.ReadAllText below throws and the type initializer fails.
           if (!File.Exists(proxyDLLFile))
           {
              shouldCompile = true;
           }
           else if (File.Exists(templateFile))
           {
              DateTime dllLastModified = File.GetLastWriteTime(proxyDLLFile);
              DateTime templateLastModified = File.GetLastWriteTime(templateFile);

              // Rebuild only when the template was written after the DLL; equal timestamps keep
              // the existing DLL.
              if (dllLastModified < templateLastModified)
              {
                  // DLL has been obsolete
                  shouldCompile = true;
              }
           }
           else
           {
               // With the proxy DLL but no template nothing can be rebuilt: the existing DLL is loaded as it is.
           }

           if (shouldCompile)
           {
               //Read a subassembly-related proxy c# template and replace the class name and sac file name as the ones are defined.
               string proxyCodes = File.ReadAllText(templateFile);

               // The placeholder tokens must match the template text exactly; any token not found
               // stays in the source unchanged.
               proxyCodes = proxyCodes.Replace("%SubassemblyClassName_Proxy%", "Carril_SCT_01_SUBR");
               proxyCodes = proxyCodes.Replace("%XamlFileName_Proxy%", "577380817bbd4be5947120973e7c858c");
               proxyCodes = proxyCodes.Replace("%Version_Proxy%", "13.3.766.0");

               string[] assembliesReferenced = new string[] {"System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll"};
               // The old DLL is removed before compiling so that a failed build leaves no outdated
               // DLL behind to be loaded later.
               if (File.Exists(proxyDLLFile)) File.Delete(proxyDLLFile);
               CompileCodes(proxyCodes, assembliesReferenced, proxyDLLFile);
           }

           InitializeMethods(proxyDLLFile);
        }

        /// <summary>
        /// A private static method for loading MethodInfo of all methods defined in Carril_SCT_01_SUBR
        /// </summary>
        /// <param name="dllFile">A compiled dll file of subassembly modules.</param>
        private static void InitializeMethods(string dllFile)
        {
           // Any failure while loading leaves the cached fields null, and the later Invoke calls
           // then throw NullReferenceException.
           try
           {
              Assembly assem = Assembly.LoadFrom(dllFile);

              // The type name must match the namespace and class written by the template, because
              // throwOnError makes a mismatch throw.
              Type type = assem.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Carril_SCT_01_SUBR", true);

              // GetMethod returns null when the name is absent and throws when overloads make the
              // match ambiguous.
              _DrawMethod = type.GetMethod("Draw");


              _GetLogicalNamesMethod = type.GetMethod("GetLogicalNames");


              _GetInputParametersMethod = type.GetMethod("GetInputParameters");


              _GetOutputParametersMethod = type.GetMethod("GetOutputParameters");


              _subassemblyProxy = Activator.CreateInstance(type);
           }
           catch (Exception)
           {
           }
        }

        /// <summary>
        /// A private static method for compiling proxy dll file according to the given soure codes. Currently, only C# is supported.
        /// </summary>
        /// <param name="sourceCodes">C# source article written in string </param>
        /// <param name="assembliesReferenced">A string array which specifies what assembly dependency(.dll) is needed</param>
        /// <param name="outputDLLPath">The output dll file path.</param>
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
           // The third argument asks for debug information alongside the output DLL.
           CompilerParameters cp = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
           cp.GenerateExecutable = false;

           using (CSharpCodeProvider provider = new CSharpCodeProvider())
           {
              CompilerResults cr = provider.CompileAssemblyFromSource(cp, sourceCodes);
              if (cr.Errors.HasErrors)
              {
                  // A compile error thrown here escapes the static constructor, so the first use
                  // of this class raises TypeInitializationException.
                  throw new ApplicationException("Failed to compile assembly from source!" + cr.Errors.ToString());
              }
           }
        }

        /// <summary>
        /// Invokes Draw() on the loaded proxy instance.
        /// </summary>
        public void Draw()
        {
           // A null instance is passed when the instance was not created; Invoke then throws
           // unless Draw is static.
           _DrawMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Invokes GetLogicalNames() on the loaded proxy instance.
        /// </summary>
        public void GetLogicalNames()
        {
           _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Invokes GetOutputParameters() on the loaded proxy instance.
        /// </summary>
        public void GetOutputParameters()
        {
           _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Invokes GetInputParameters() on the loaded proxy instance.
        /// </summary>
        public void GetInputParameters()
        {
           _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }
    }
}
