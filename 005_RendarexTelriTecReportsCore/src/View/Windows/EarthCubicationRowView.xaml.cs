/*
 * Collects the inputs for an earth cubication report and builds it when Ok is pressed. The caller
 * supplies corridors, alignments and sample line groups, plus material names and mass haul view
 * items keyed by sample line group ObjectId. Loading fills the lists and selects each first entry,
 * which makes the group handler rebuild the material and mass haul lists for that group. Ok
 * creates a CLReportBuilder for EarthCubicationController, with headers from tableHeader and rows
 * from CivilUtils.GetEarthCubicationRows. It then saves the report and shows the outcome; the
 * window closes after every Ok or cancel.
 */
namespace Rendarex.TelriTec.Reports.Core.View.Windows {
    using Assets;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.Civil.DatabaseServices;
    using Controller;
    using Controller.CivilObjects;
    using Controller.Reports;
    using Controller.Reports.CL;
    using MahApps.Metro.Controls;
    using MahApps.Metro.Controls.Dialogs;
    using Model;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    ///     Lógica de interacción para EarthCubicationRowView.xaml
    /// </summary>
    public partial class EarthCubicationRowView : MetroWindow
    {
        #region Constructors
        /// <summary>
        /// Fields are assigned before InitializeComponent, so they are already set if a handler
        /// wired in XAML fires while the components are being created.
        /// </summary>
        public EarthCubicationRowView(IEnumerable<EntityNameItem> corridors,
                                    IOrderedEnumerable<EntityNameItem> alignments,
                                    IEnumerable<EntityNameItem> smpLineGrps,
                                    Dictionary<ObjectId, string[]> materialList,
                                    Dictionary<ObjectId,EntityNameItem[]> massHauls )
        {
            Alignments = alignments;
            SampleLinesGroups = smpLineGrps;
            MaterialList = materialList;
            MassHaulViews = massHauls;
            Corridors = corridors;
            this.InitializeComponent();
        }
        #endregion

        #region  Event Handlers
        private async void Button_Click(object sender, RoutedEventArgs e)
        {
            Button btn = sender as Button;
            if (btn.Content.ToString() == "Ok")
            {
                CLReportBuilder<EarthCubicationRow> builder = new CLReportBuilder<EarthCubicationRow>(typeof(EarthCubicationController));
                // The lambda reads tableHeader.Data when the builder calls it, not when it is
                // assigned, so header edits made before Ok are used.
                builder.CreateHeaders = (() =>
                {
                    return this.tableHeader.Data;
                });
                // The data is an object array packed at the CreateReport call in a fixed order:
                // sample line group item, alignment entity, material name; the casts here depend
                // on that order.
                builder.GetReportData = ((object data) => {
                    object[] d = data as object[];
                    return CivilUtils.GetEarthCubicationRows(d[0] as EntityNameItem, d[1] as Alignment, d[2] as string);
                });
                // Only the alignment, material and sample line group selections are checked and
                // used; the corridor and mass haul selections do not feed the report.
                if (this.listOfAlignments.SelectedIndex != -1 && 
                    this.listOfMaterials.SelectedIndex != -1 &&
                    this.listOfLineGroups.SelectedIndex != -1)
                {
                    EntityNameItem selSampleLineGroup = this.listOfLineGroups.SelectedItem as EntityNameItem;
                    string selMaterial = this.listOfMaterials.SelectedItem as string;
                    // The sample line group is passed as its EntityNameItem, but the alignment as
                    // its underlying Entity, matching the casts in GetReportData; a group without
                    // materials passes the "Ninguno" placeholder as the material.
                    builder.CreateReport((new object[] { selSampleLineGroup , (this.listOfAlignments.SelectedItem as EntityNameItem).Entity, selMaterial }));
                    string msg;
                    string pth;
                    // Save reports its outcome and gives a message and the output path, which
                    // ShowReportResult displays.
                    await ReportUtils.ShowReportResult(this, builder.Save(out msg, out pth), msg, pth);
                }
                else
                {
                    await DialogManager.ShowMessageAsync(this, Strings.TITLE_REPORT, Strings.WAR_NO_CORRIDOR_SEL);
                }
            }
            else this.DialogResult = false;
            // This runs on every path, so the window also closes after the warning and after a
            // report, without DialogResult being set on the Ok path.
            this.Close();
        }
        private void MetroWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // The report title is written here as a literal rather than taken from Strings.
            this.tableHeader.ReportTitle = "CUBICACIÓN DE TIERRAS";
            foreach (EntityNameItem item in this.Corridors) { this.listOfCorridors.Items.Add(item); }
            foreach (EntityNameItem item in this.Alignments) { this.listOfAlignments.Items.Add(item); }
            foreach(EntityNameItem item in this.SampleLinesGroups) { this.listOfLineGroups.Items.Add(item); }
            // Selecting the first line group in code raises SelectionChanged, which fills the
            // material and mass haul lists before the user acts.
            if (this.listOfCorridors.Items.Count > 0) this.listOfCorridors.SelectedIndex = 0;
            if (this.listOfAlignments.Items.Count > 0) this.listOfAlignments.SelectedIndex = 0;
            if (this.listOfLineGroups.Items.Count > 0) this.listOfLineGroups.SelectedIndex = 0;
        }
        private void listOfLineGroups_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Both dependent lists are cleared so they only ever hold entries for the group now
            // selected.
            this.listOfMaterials.Items.Clear();
            this.listOfMassHaul.Items.Clear();
            if(this.listOfLineGroups.SelectedIndex != -1)
            {
                EntityNameItem sampleLineGroup = this.listOfLineGroups.SelectedItem as EntityNameItem;
                // Lookup is by the group entity's ObjectId; a group with no entry gets the single
                // item "Ninguno" instead of an empty list.
                if (this.MaterialList.ContainsKey(sampleLineGroup.Entity.Id)) this.MaterialList[sampleLineGroup.Entity.Id].ToList().ForEach(x => this.listOfMaterials.Items.Add(x));
                else this.listOfMaterials.Items.Add("Ninguno");
                if (this.MassHaulViews.ContainsKey(sampleLineGroup.Entity.Id)) this.MassHaulViews[sampleLineGroup.Entity.Id].ToList().ForEach(x => this.listOfMassHaul.Items.Add(x));
                else this.listOfMassHaul.Items.Add("Ninguno");
            }
            else
            {
                this.listOfMaterials.Items.Add("Ninguno");
                this.listOfMassHaul.Items.Add("Ninguno");
            }
            // Index 0 is always valid here, because every branch above adds at least one item to
            // each list.
            this.listOfMaterials.SelectedIndex =0;
            this.listOfMassHaul.SelectedIndex = 0;
        }
        #endregion

        #region Data Members
        /// <summary>
        /// Inputs from the constructor, read only by the Loaded and selection handlers.
        /// </summary>
        IEnumerable<EntityNameItem> Corridors;
        IEnumerable<EntityNameItem> Alignments;
        IEnumerable<EntityNameItem> SampleLinesGroups;
        Dictionary<ObjectId, string[]> MaterialList;
        Dictionary<ObjectId,EntityNameItem[]> MassHaulViews;
        #endregion
    }
}
