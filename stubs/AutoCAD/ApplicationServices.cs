// Stand-in for Autodesk.AutoCAD.ApplicationServices: one document at a time, and modal dialogs shown for real.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public class Document
    {
        public Database Database { get; }
        public Editor Editor { get; }
        public string Name { get; }

        public Document(Database database, string name)
        {
            Database = database;
            Name = name;
            Editor = new Editor(this);
        }

        public DocumentLock LockDocument() => new DocumentLock();
    }

    public sealed class DocumentLock : IDisposable
    {
        public void Dispose() { }
    }

    public class DocumentCollection
    {
        public Document MdiActiveDocument { get; set; }
    }

    public static class Application
    {
        public static DocumentCollection DocumentManager => Core.Application.DocumentManager;

        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.Form form) => form.ShowDialog();

        public static bool? ShowModalWindow(System.Windows.Window window) => window.ShowDialog();
    }
}

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static class Application
    {
        public static DocumentCollection DocumentManager { get; } = new DocumentCollection();
    }
}

namespace Autodesk.AutoCAD.Windows
{
    /// <summary>Asks for the file name on the command line, offering the default name.</summary>
    public class SaveFileDialog
    {
        [Flags]
        public enum SaveFileDialogFlags { None = 0, AllowAnyExtension = 4, DoNotWarnIfFileExist = 8 }

        private readonly string title, defaultName;

        public string Filename { get; private set; }

        public SaveFileDialog(string title, string defaultName, string extension, string dialogName, SaveFileDialogFlags flags)
        {
            this.title = title;
            this.defaultName = System.IO.Path.HasExtension(defaultName) || string.IsNullOrEmpty(extension) ? defaultName : defaultName + "." + extension;
        }

        public System.Windows.Forms.DialogResult ShowDialog()
        {
            StandIn.Terminal.Write("\n" + title + " <" + defaultName + ">: ");
            var answer = StandIn.Terminal.Answer();
            if (answer == null || answer == "*cancel*") return System.Windows.Forms.DialogResult.Cancel;
            Filename = answer.Length == 0 ? defaultName : answer;
            return System.Windows.Forms.DialogResult.OK;
        }
    }
}
