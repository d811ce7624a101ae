/*
 * Holds a ListView of VFEntry rows for a cross section and fills it row by row while a progress
 * overlay counts the loaded rows. Fill clears the table, records how many entries to expect, and
 * queues one Add per entry on the dispatcher. Each Add numbers its row and advances the counter
 * until the overlay hides. Last and Pop treat a row with a Parent as belonging to that parent, and
 * CivilReport turns every row into a station, signed offset and elevation point.
 */
using Rendarex.TelriTec.Reports.Core.Assets;
using Rendarex.TelriTec.Reports.Core.Model;
using Rendarex.TelriTec.Reports.Core.View.UIController;

using System;
using System.Linq;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;

namespace Rendarex.TelriTec.Reports.Core.View.Controls
{
    /// <summary>
    /// Interaction logic for CrossSectionTable.xaml
    /// </summary>
    public partial class CrossSectionTable : UserControl
    {
        public bool ProgressVisibility 
        {
            get
            { return this.progress_area.Visibility == Visibility.Visible; }
            set
            {
                if(value)
                    this.progress_area.Visibility = Visibility.Visible;
                else
                    this.progress_area.Visibility = Visibility.Hidden;
            }
        }
        public ListView List
        {
            get { return this.table; }
        }
        /// <summary>
        /// Returns the entry behind the last row: the row itself when it has no Parent, otherwise
        /// its Parent, or null when the table is empty.
        /// </summary>
        public VFEntry Last 
        {
            get
            {
                if (this.table.Items.Count > 0)
                {
                    var entry = (this.table.Items[this.table.Items.Count - 1] as VFEntry);
                    return (entry.Parent == null) ? entry : entry.Parent;
                }
                else
                    return null;
            }
        }
        public VFEntry Popped;
        private int entry_count = 0;
        private int entry_progress = 0;
        public CrossSectionTable()
        {
            InitializeComponent();
        }
        public void Add(VFEntry entry)
        {
            // The index is the row's position at the moment it is added, so it matches the row's
            // place while rows are only appended and removed from the end, as Add and Pop do.
            entry.Index = this.List.Items.Count;
            this.List.Items.Add(entry);
            ReportProgress();
        }
        private void ReportProgress()
        {
            // A zero count means no Fill is running, so single Add calls leave the overlay alone.
            // Example: 3 of 8 entries shows 37.50% (3/8); at 8 of 8 the overlay hides and the
            // count resets to zero.
            if (this.entry_count > 0)
            {
                this.entry_progress++;
                double progress = (double)entry_progress / entry_count;
                progress *= 100;
                this.tag_progress.Text = string.Format("Cargando {2:N2}% ({0}/{1})...", entry_progress, entry_count, progress);
                if (this.entry_progress >= this.entry_count)
                {
                    this.ProgressVisibility = false;
                    this.entry_count = 0;
                }
            }
        }
        public async Task Fill(IEnumerable<VFEntry> entries)
        {
            this.ProgressVisibility = true;
            this.List.Items.Clear();
            this.entry_count = entries.Count();
            this.entry_progress = 0;
            // With no entries no row reports progress, so the overlay is not shown.
            this.ProgressVisibility = this.entry_count > 0;
            // The task only queues the Add calls at Background priority, so awaiting Fill returns
            // once they are queued, and the rows appear later on the UI thread. Without an
            // Application the control's own Dispatcher is used.
            await Task.Factory.StartNew(() =>
            {
                if (Application.Current == null)
                {
                    foreach (var entry in entries)
                        this.Dispatcher.BeginInvoke( new Action(() => { Add(entry); }), DispatcherPriority.Background);
                }
                else
                {
                    foreach (var entry in entries)
                        Application.Current.Dispatcher.BeginInvoke(new Action(() => { Add(entry); }), DispatcherPriority.Background);
                }
            });

        }
        public VFEntry Pop()
        {
            if (this.List.Items.Count > 0)
            {
                // Popped holds the result of Last, which is the parent entry when the removed row
                // is a child row.
                this.Popped = this.Last;
                this.List.Items.RemoveAt(this.List.Items.Count - 1);
                return this.Popped;
            }
            else
                return null;
        }
        public CivilCurvaMasa[] CivilReport()
        {
            var points = new List<CivilCurvaMasa>();
            foreach (VFEntry entry in this.List.Items)
            {
                double st;
                double off;
                double el;
                // Child rows take station and base elevation from their Parent, and left-side
                // offsets become negative. Example: a parent at station 100 and elevation 50 with
                // a left child of Distance 3 and Desnivel -2 gives (100, -3, 48).
                st = entry.Parent == null ? entry.Station : entry.Parent.Station;
                off = entry.LeftOrientation ? entry.Distance * -1 : entry.Distance;
                el = entry.Parent == null ? entry.Elevation + entry.Desnivel : entry.Parent.Elevation + entry.Desnivel;
                points.Add(new CivilCurvaMasa() { Station = st, Offset = off, Elevation = el });
            }
            return points.ToArray();
        }
        #region UI
        private void OnPaste(object sender, DataObjectPastingEventArgs e)
        {
            UIControllerUtils.ValidateOnPasteAsNumber(sender as TextBox, e);
        }
        private void OnInput_Changed(object sender, TextCompositionEventArgs e)
        {
            UIControllerUtils.ValidateInputAsNumber(e, false);
        }
        private void OnInputNeg_Changed(object sender, TextCompositionEventArgs e)
        {
            UIControllerUtils.ValidateInputAsNumber(e, true);
        }
        #endregion

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // These static fields are shared by every row control, so rows write into whichever
            // table loaded last.
            OffsetRow.List = this.table;
            StationRow.List = this.table;

            h_desnivel.Text = Strings.H_DESNIVEL;
            h_distance.Text = Strings.H_DIST;
            h_distance_lft.Text = Strings.H_IZQ;
            h_distance_rgt.Text = Strings.H_DER;
            h_elevation.Text = Strings.H_ELEVATION;
            h_station.Text = Strings.H_STATION;

            this.ProgressVisibility = false;
        }
    }
}
