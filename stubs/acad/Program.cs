// Stand-in for the host program: acad.exe [--drawing FILE] PLUGIN.dll...
// Loads each plug-in as NETLOAD does, then reads standard input: a line names a command and the
// lines after it answer its prompts. Host commands: LIST, SAVE FILE, -SUBASSEMBLY NAME.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace StandIn
{
    public static class Program
    {
        private static readonly Dictionary<string, MethodInfo> Commands = new Dictionary<string, MethodInfo>(StringComparer.OrdinalIgnoreCase);
        private static readonly Dictionary<Type, object> CommandObjects = new Dictionary<Type, object>();
        private static readonly List<Assembly> Plugins = new List<Assembly>();
        private static readonly List<IExtensionApplication> Applications = new List<IExtensionApplication>();

        [STAThread]
        public static int Main(string[] args)
        {
            // UTF-8 whatever the locale, so names such as "CUADRO DE CONSTRUCCIÓN" reach the reader intact.
            Console.InputEncoding = Console.OutputEncoding = new System.Text.UTF8Encoding(false);
            var database = new Database();
            string name = "Drawing1.dwg";
            var plugins = new List<string>();
            for (int i = 0; i < args.Length; i++)
            {
                if (args[i] == "--drawing") { name = args[++i]; DrawingFile.Load(database, name); }
                else plugins.Add(args[i]);
            }
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument = new Document(database, name);
            foreach (var plugin in plugins) Load(Path.GetFullPath(plugin));
            DialogDriver.Start();

            string line;
            while ((line = Terminal.ReadLine()) != null)
            {
                line = line.Trim();
                if (line.Length == 0) continue;
                Terminal.Write("Command: " + line + Environment.NewLine);
                // An exception from a command is written to the output and reading goes on, where
                // AutoCAD would show its unhandled-exception dialog; the TargetInvocationException
                // that Invoke wraps it in is peeled off first.
                try { Run(line); }
                catch (System.Exception e)
                {
                    while (e is TargetInvocationException && e.InnerException != null) e = e.InnerException;
                    Terminal.Write(Environment.NewLine + "*Error* " + e.GetType().Name + ": " + e.Message);
                }
                Terminal.Write(Environment.NewLine);
            }
            foreach (var app in Applications) app.Terminate();
            DialogDriver.DisposeForms();
            return 0;
        }

        /// <summary>NETLOAD: Initialize, then the commands of the CommandClass types, else of all public types.</summary>
        private static void Load(string path)
        {
            // An assembly that a plug-in asks for by another version is taken from the plug-in's folder, as a binding redirect would.
            var folder = Path.GetDirectoryName(path);
            AppDomain.CurrentDomain.AssemblyResolve += (sender, e) =>
            {
                var file = Path.Combine(folder, new AssemblyName(e.Name).Name + ".dll");
                return File.Exists(file) ? Assembly.LoadFrom(file) : null;
            };
            var assembly = Assembly.LoadFrom(path);
            Plugins.Add(assembly);
            // Types and methods that need what this machine lacks (WPF) are passed over; the rest load.
            Type[] types;
            try { types = assembly.GetTypes(); }
            catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
            foreach (var type in types.Where(t => Loads(() => typeof(IExtensionApplication).IsAssignableFrom(t) && !t.IsAbstract, false)))
            {
                var app = (IExtensionApplication)Activator.CreateInstance(type);
                app.Initialize();
                Applications.Add(app);
            }
            var classes = assembly.GetCustomAttributes<CommandClassAttribute>().Select(a => a.Type).ToList();
            foreach (var type in classes.Count > 0 ? classes : types.Where(t => t.IsPublic))
                foreach (var method in Loads(() => type.GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static), new MethodInfo[0]))
                    if (Loads(() => method.IsDefined(typeof(CommandMethodAttribute)), false))
                        foreach (var command in method.GetCustomAttributes<CommandMethodAttribute>())
                            Commands[command.GlobalName] = method;
        }

        private static T Loads<T>(Func<T> get, T otherwise)
        {
            try { return get(); }
            catch (TypeLoadException) { return otherwise; }
            catch (FileNotFoundException) { return otherwise; }
        }

        private static void Run(string line)
        {
            var words = line.Split(new[] { ' ' }, 2);
            var document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            switch (words[0].ToUpperInvariant())
            {
                case "LIST":
                    foreach (var obj in DrawingFile.Contents(document.Database))
                        Terminal.Write(DrawingFile.Describe(obj) + Environment.NewLine);
                    return;
                case "SAVE":
                    DrawingFile.Save(document.Database, words[1].Trim());
                    return;
                case "-SUBASSEMBLY":
                    RunSubassembly(words[1].Trim());
                    return;
            }
            if (!Commands.TryGetValue(words[0], out var method))
            {
                Terminal.Write("Unknown command \"" + words[0].ToUpperInvariant() + "\".");
                return;
            }
            object target = null;
            // One object per declaring type serves the whole run, since there is one document
            // here; AutoCAD makes one per document for instance commands.
            if (!method.IsStatic && !CommandObjects.TryGetValue(method.DeclaringType, out target))
                CommandObjects[method.DeclaringType] = target = Activator.CreateInstance(method.DeclaringType);
            method.Invoke(target, null);
        }

        /// <summary>Does what Civil 3D does with a subassembly: creates Subassembly.NAME and calls its four methods.</summary>
        private static void RunSubassembly(string name)
        {
            var type = Plugins.Select(a => a.GetType("Subassembly." + name)).FirstOrDefault(t => t != null)
                ?? throw new ArgumentException("No subassembly " + name);
            var subassembly = Activator.CreateInstance(type, true);
            foreach (var call in new[] { "GetInputParameters", "GetOutputParameters", "GetLogicalNames", "Draw" })
                type.GetMethod(call).Invoke(subassembly, null);
        }
    }
}
