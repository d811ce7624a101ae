/*
 * A window for choosing one of the given entities and exporting its slope element rows as a CL
 * report. The Loaded handler fills the list from the entities passed to the constructor and
 * preselects the first one. On Ok, a report builder is wired with the header data and a row
 * source, run on the selected entity, and saved, and the result is shown. Any other button sets
 * DialogResult to false, and the window closes after either path.
 */
using System.Collections.Generic;
using Rendarex.TelriTec.Reports.Core.Controller;
using Rendarex.TelriTec.Reports.Core.Model;
using Rendarex.TelriTec.Reports.Core.View;
using Rendarex.TelriTec.Reports.Core.View.Controls;
using Rendarex.TelriTec.Reports.Core.Controller.Reports;
using Rendarex.TelriTec.Reports.Core.Controller.Reports.CL;
using Rendarex.TelriTec.Reports.Core.Assets;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using MahApps.Metro.Controls;
using MahApps.Metro.Controls.Dialogs;
using Rendarex.TelriTec.Reports.Core;
using Rendarex.TelriTec.Reports.Core.Controller;
using Rendarex.TelriTec.Reports.Core.Controller.CivilObjects;
using Rendarex.TelriTec.Reports.Core.Controller.Reports;
using Rendarex.TelriTec.Reports.Core.Controller.Reports.CL;
using Rendarex.TelriTec.Reports.Core.Model;
using Rendarex.TelriTec.Reports.Core.View.Controls;

namespace Rendarex.TelriTec.Reports.Core.View.Windows
{
    /// <summary>
    /// Interaction logic for SlopeElementRowView.xaml
    /// </summary>
    public partial class SlopeElementRowView : MetroWindow
    {
        /// <summary>
        /// Held from construction until the Loaded handler copies it into the list.
        /// </summary>
        private IEnumerable<EntityNameItem> Entities;

        public SlopeElementRowView(IEnumerable<EntityNameItem> entities)
        {
            Entities = entities;
            InitializeComponent();
        }

        private async void Button_Click(object sender, RoutedEventArgs e)
        {
            Button btn = sender as Button;

            // The buttons are told apart by their caption, so any button not reading "Ok" acts as
            // cancel.
            if (btn.Content.ToString() == "Ok")
            {
                CLReportBuilder<SlopeElementRow> builder = new CLReportBuilder<SlopeElementRow>(typeof(SlopeElementsController));
                // Both callbacks are set before CreateReport runs: headers come from the header
                // control, and rows from the selected entity treated as a Civil profile.
                builder.CreateHeaders = () => { return tableHeader.Data; };

                builder.GetReportData = (data) => { return CivilUtils.GetSlopeElementRows(data as Autodesk.Civil.DatabaseServices.Profile); };

                if (listOfProfiles.SelectedIndex != -1)
                {
                    builder.CreateReport((listOfProfiles.SelectedItem as EntityNameItem).Entity);
                    // Save reports success and returns a message and an output path for the result
                    // dialog.
                    bool res = builder.Save(out string msg, out string pth);
                    await ReportUtils.ShowReportResult(this, res, msg, pth);
                }
                else
                    await DialogManager.ShowMessageAsync(this, Strings.TITLE_REPORT, Strings.WAR_NO_PROFILE_SEL);
            }
            else { this.DialogResult = false; }

            // Runs after either branch, once any awaited dialog call has finished.
            this.Close();
        }

        private void MetroWindow_Loaded(object sender, RoutedEventArgs e)
        {
            tableHeader.ReportTitle = "ELEMENTOS DE LA RASANTE";

            foreach (EntityNameItem p in Entities)
                listOfProfiles.Items.Add(p);

            // Preselecting the first item lets Ok proceed without a manual pick; with no entities
            // the index stays -1, and Ok shows the warning instead.
            if (listOfProfiles.Items.Count > 0)
                listOfProfiles.SelectedIndex = 0;
        }
    }
}
