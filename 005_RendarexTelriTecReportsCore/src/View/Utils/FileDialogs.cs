namespace Rendarex.TelriTec.Reports.Core.View.Utils {
    using Microsoft.Win32;

    using Controller;

    /// <summary>
    /// Asks for a file to open among the given extensions.
    /// </summary>
    public class FilePicker {
        private readonly string[] extensions;

        public FilePicker(string[] extensions) {
            this.extensions = extensions;
        }

        public bool PickPath(string category, string title, out string path) {
            var dialog = new OpenFileDialog { Title = title, Filter = extensions.FormatFileFilter(category) };
            path = dialog.ShowDialog() == true ? dialog.FileName : null;
            return path != null;
        }
    }

    /// <summary>
    /// Asks for a file to save to and hands it to the handler with the saving parameters.
    /// </summary>
    public class FileSaver {
        public delegate void SaveHandler(string filename, object[] savingParameters);

        private readonly SaveHandler handler;
        private readonly string[] extensions;

        public FileSaver(SaveHandler handler, string[] extensions) {
            this.handler = handler;
            this.extensions = extensions;
        }

        public string SavedFileName { get; private set; }

        public void Save(string category, string title, object[] parameters) {
            var dialog = new SaveFileDialog { Title = title, Filter = extensions.FormatFileFilter(category) };
            if(dialog.ShowDialog() == true) {
                handler(dialog.FileName, parameters);
                SavedFileName = dialog.FileName;
            }
        }
    }
}
