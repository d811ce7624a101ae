/*
 * Edits a table of cross-section stations and distances held in the table control, and loads it
 * from VF or CSV files or saves it as text. Every button handler first checks
 * table.ProgressVisibility and only shows a wait message while it is set, so the table is not
 * changed during a fill. Opening picks a path, chooses a parser by extension, parses and then
 * awaits table.Fill. Saving passes the table to a FileSaver callback that writes one line per
 * report entry. Errors from opening or saving are caught and shown as a dialog rather than
 * escaping the async void handlers.
 */
namespace Rendarex.TelriTec.Reports.Core.View.Windows {
    using MahApps.Metro.Controls;
    using MahApps.Metro.Controls.Dialogs;
    using Model;
    using Controller;
    using Assets;
    using Controls;
    using Utils;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Windows;

    /// <summary>
    ///     Lógica de interacción para CrossSectionEditorWindow.xaml
    /// </summary>
    public partial class CrossSectionEditorWindow : MetroWindow
    {
        #region Constructors
        public CrossSectionEditorWindow()
        {
            InitializeComponent();
        }
        #endregion

        #region Event Handlers
        /// <summary>
        /// Tooltips are taken from the Strings resources when the window loads, not set in XAML.
        /// </summary>
        private void MetroWindow_Loaded(object sender, RoutedEventArgs e)
        {
            this.Title = Strings.TITLE_CROSS;
            this.btn_add_distance.ToolTip = Strings.TIP_ADD_DIST;
            this.btn_add_station.ToolTip = Strings.TIP_ADD_STATION;
            this.btn_open.ToolTip = Strings.TIP_OPEN_FILE;
            this.btn_remove.ToolTip = Strings.TIP_REMOVE;
            this.btn_save.ToolTip = Strings.TIP_SAVE_FILE;
        }
        private async void btn_open_Click(object sender, RoutedEventArgs e)
        {
            // An empty string means no error; the catch fills it and the check after the try shows
            // it.
            String str = string.Empty;
            if (this.table.ProgressVisibility)
            {
                await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, Strings.MSG_WAIT); return;
            }
            try
            {
                // The picker is limited to the CSV and VF extensions.
                FilePicker picker = new FilePicker(new string[] { "CSV", "VF" });
                string pth = null;
                // If PickPath returns false, nothing is parsed and the table stays as it was.
                if (picker.PickPath(Strings.CAT_CROSS_SECTION, Strings.TITLE_CROSS, out pth))
                {
                    FileInfo file = new FileInfo(pth);
                    List<VFEntry> parsedList = null;
                    IVFParsable parser = null;
                    // The extension is matched by substring, ignoring case, with VF tried before
                    // CSV; any other extension leaves parser null and nothing is loaded.
                    if (file.Extension.ToUpper().Contains("VF")) { parser = new VFParser(pth); }
                    else if (file.Extension.ToUpper().Contains("CSV")) { parser = new CSVVFParser(pth); }
                    if (parser != null)
                    {
                        // Parse has to run before Content is read, since the list comes from the
                        // parse.
                        parser.Parse();
                        parsedList = parser.Content;
                        // Fill replaces what the table shows with the parsed entries and is
                        // awaited, so an exception from it is caught below.
                        await this.table.Fill(parsedList);
                    }
                }
            }
            catch (Exception err) { str = err.Message; }
            if (str.Length > 0) await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, str);
        }
        private async void btn_save_Click(object sender, RoutedEventArgs e)
        {
            if (this.table.ProgressVisibility)
            {
                await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, Strings.MSG_WAIT); return;
            }
            string str = string.Empty;
            try
            {
                // The callback gets the path the user chose plus the parameters passed to Save;
                // item 0 must be the CrossSectionTable given there.
                FileSaver.SaveHandler handler = ((string filename, object[] savingParameters) => {
                    CrossSectionTable table = savingParameters[0] as CrossSectionTable;
                    // CivilReport turns the table into report entries, and each entry's ToString
                    // becomes one line of the text file.
                    CivilCurvaMasa[] masa = table.CivilReport();
                    string[] arr = masa.Select(x => x.ToString()).ToArray();
                    System.IO.File.WriteAllLines(filename, arr);
                });
                FileSaver saver = new FileSaver(handler, new string[] { "TXT"});
                saver.Save(Strings.CAT_CROSS_SECTION, Strings.TITLE_CROSS, new object[] { this.table });
                // An empty or null SavedFileName is taken as a cancelled save, so no confirmation
                // appears.
                if (saver.SavedFileName != null && saver.SavedFileName.Length > 0) await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, Strings.MSG_FILE_SAVE);
            }
            catch (Exception err) { str = err.Message; }
            // Save errors are wrapped in the ERR_SAV_FILE format text, unlike open errors, which
            // are shown raw.
            if (str.Length > 0) await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, string.Format(Strings.ERR_SAV_FILE, str));
        }
        private async void btn_add_station_Click(object sender, RoutedEventArgs e)
        {
            if (this.table.ProgressVisibility)
            {
                await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, Strings.MSG_WAIT); return;
            }
            // A new station starts at zero values and copies LeftOrientation from the last row, or
            // uses false when the table is empty.
            this.table.Add(ReportUtils.CreateStation(0, 0, 0, this.table.Last != null ? this.table.Last.LeftOrientation : false, 0));
        }
        private async void btn_add_distance_Click(object sender, RoutedEventArgs e)
        {
            if (this.table.ProgressVisibility)
            {
                await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, Strings.MSG_WAIT); return;
            }
            // A distance is built from the last row, so at least one row must exist; with an empty
            // list the user is warned to add a station first.
            if(this.table.List.Items.Count > 0) this.table.Add(ReportUtils.AddDistance(this.table.Last, 0, this.table.Last.LeftOrientation, 0));
            else await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, Strings.WAR_FIRST_ADD_ST);
        }
        private async void btn_remove_Click(object sender, RoutedEventArgs e)
        {
            if (this.table.ProgressVisibility)
            {
                await DialogManager.ShowMessageAsync(this, Strings.TITLE_CROSS, Strings.MSG_WAIT); return;
            }
            // Removal is left to table.Pop, behind the same progress guard as the other buttons.
            this.table.Pop();
        }
        #endregion
    }
}
