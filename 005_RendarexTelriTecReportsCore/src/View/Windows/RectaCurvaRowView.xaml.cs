/*
 * Lets the user pick one of the alignment items given to the constructor and builds a recta-curva
 * report for it on Ok. The report uses a CLReportBuilder for RectasCurvasController, with headers
 * read from tableHeader and rows from CivilUtils.GetRectaCurvaRows. After it is saved, ReportUtils
 * shows the message and path. Any other button sets DialogResult to false, and the window closes
 * in every case.
 */
namespace Rendarex.TelriTec.Reports.Core.View.Windows {
    using Assets;
    using Controller;
    using Controller.CivilObjects;
    using Controller.Reports;
    using Controller.Reports.CL;
    using MahApps.Metro.Controls;
    using MahApps.Metro.Controls.Dialogs;
    using Model;
    using System;
    using System.Collections.Generic;
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    ///     Lógica de interacción para RectaCurvaRowView.xaml
    /// </summary>
    public partial class RectaCurvaRowView : MetroWindow
    {
        #region Constructors
        public RectaCurvaRowView(IEnumerable<EntityNameItem> entities)
        {
            Entities = entities;
            this.InitializeComponent();
        }
        #endregion

        #region EventHandlers
        private async void Button_Click(object sender, RoutedEventArgs e)
        {
            Button btn = sender as Button;
            if (btn.Content.ToString() == "Ok")
            {
                CLReportBuilder<RectaCurvaRow> builder = new CLReportBuilder<RectaCurvaRow>(typeof(RectasCurvasController));
                builder.CreateHeaders = (() =>
                {
                    return this.tableHeader.Data;
                });
                builder.GetReportData = ((object data) => {
                    // The data is the selected item's Entity; the cast with as yields null if that
                    // entity is not an Alignment.
                    return CivilUtils.GetRectaCurvaRows(data as Autodesk.Civil.DatabaseServices.Alignment);
                });
                if (this.listOfAlignments.SelectedIndex != -1)
                {
                    // The Entity, not the EntityNameItem wrapper, is passed, which is what
                    // GetReportData expects.
                    builder.CreateReport((this.listOfAlignments.SelectedItem as EntityNameItem).Entity);
                    string msg;
                    string pth;
                    await ReportUtils.ShowReportResult(this, builder.Save(out msg, out pth), msg, pth);
                }
                else
                {
                    // When nothing is selected, the warning is shown and the window still closes
                    // below.
                    await DialogManager.ShowMessageAsync(this, Strings.TITLE_REPORT, Strings.WAR_NO_ALIGMENT_SEL);
                }
            }
            else  this.DialogResult = false;
            this.Close();
        }
        private void MetroWindow_Loaded(object sender, RoutedEventArgs e)
        {
            foreach (EntityNameItem item in this.Entities)
            {
                this.listOfAlignments.Items.Add(item);
            }
            // The first alignment is preselected, so Ok can run without a click whenever the list
            // is not empty.
            if (this.listOfAlignments.Items.Count > 0) this.listOfAlignments.SelectedIndex = 0;
        }
        #endregion

        #region Data Members
        /// <summary>
        /// Set only by the constructor and read once when the window loads.
        /// </summary>
        IEnumerable<EntityNameItem> Entities;
        #endregion
    }
}
