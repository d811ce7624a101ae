using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Civil.Tests
{
    /// <summary>Runs the host stand-in, acad.exe, with plug-ins from the test's folder and a script on its standard input.</summary>
    public static class Host
    {
        public static readonly string Folder = AppDomain.CurrentDomain.BaseDirectory;
        public static readonly string Root = FindRoot();

        private static string FindRoot()
        {
            var dir = Folder;
            while (!File.Exists(Path.Combine(dir, "Civil.sln"))) dir = Path.GetDirectoryName(dir);
            return dir;
        }

        /// <summary>The lines that the last LIST of the output printed, up to the blank line after them.</summary>
        public static string[] Listed(string output) =>
            output.Substring(output.LastIndexOf("Command: LIST")).Split('\n').Skip(1).TakeWhile(l => l.Length > 0).ToArray();

        /// <summary>The objects that the last LIST of the output printed, of the given kind.</summary>
        public static List<DrawingRecord> Listed(string output, string kind) =>
            Listed(output).Where(l => l.StartsWith(kind + " ")).Select(DrawingRecord.Parse).ToList();

        public static string Get(this DrawingRecord record, string key) => record.Text(key, null);

        /// <summary>Opens a drawing file in this process as the active document, for code that runs without the host.</summary>
        public static Database Open(string drawing)
        {
            var db = new Database();
            DrawingFile.Load(db, drawing);
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument = new Autodesk.AutoCAD.ApplicationServices.Document(db, drawing);
            return db;
        }

        /// <summary>The objects of an open drawing of the given kind, as LIST prints them.</summary>
        public static List<DrawingRecord> Listed(Database db, string kind) =>
            DrawingFile.Contents(db).Select(DrawingFile.Describe).Where(l => l.StartsWith(kind + " ")).Select(DrawingRecord.Parse).ToList();

        public static string Example(string name) => Path.Combine(Root, "examples", name);

        public static string NewFolder() => Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;

        /// <summary>Writes a drawing file and gives its path.</summary>
        public static string Drawing(params string[] lines)
        {
            var path = Path.Combine(NewFolder(), "drawing.txt");
            File.WriteAllLines(path, lines);
            return path;
        }

        public static string Run(string drawing, string script, params string[] plugins) => RunIn(NewFolder(), drawing, script, plugins);

        /// <summary>Runs the host with the given home folder, where file prompts offer their defaults.</summary>
        public static string RunIn(string home, string drawing, string script, params string[] plugins) => RunFrom(Folder, home, drawing, script, plugins);

        /// <summary>Runs the acad.exe of the given folder, with plug-ins of that folder.</summary>
        public static string RunFrom(string hostFolder, string home, string drawing, string script, params string[] plugins)
        {
            var args = (drawing != null ? "--drawing \"" + drawing + "\" " : "") + string.Join(" ", Array.ConvertAll(plugins, p => "\"" + Path.Combine(hostFolder, p) + "\""));
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(hostFolder, "acad.exe") + "\" " + args)
            {
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                StandardOutputEncoding = System.Text.Encoding.UTF8,
                StandardErrorEncoding = System.Text.Encoding.UTF8,
                UseShellExecute = false,
                WorkingDirectory = Folder,
            };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            start.EnvironmentVariables["HOME"] = home;
            using (var process = Process.Start(start))
            {
                var error = process.StandardError.ReadToEndAsync();
                process.StandardInput.Write(script.Replace("\r\n", "\n"));
                process.StandardInput.Close();
                var output = process.StandardOutput.ReadToEnd();
                if (!process.WaitForExit(120000)) { process.Kill(); throw new TimeoutException(output); }
                return output + error.Result;
            }
        }
    }
}
