/*
 * Lets the user pick a Civil 3D alignment and list its profiles, and pick section objects and list
 * their stations, then hands the choices back to the caller. btnselALG_Click fills comboBox1 with
 * the one picked alignment and LSbox2 with its profile names, keeping the alignment's index in
 * comboBox1.Tag. btnSelSecs_Click stores the editor selection in SectionSelection and fills LSbox1
 * with station labels. okbtn sets DialogResult to OK, after which the caller reads the chosen
 * indices and the selection through PFselID.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Windows.Forms;
using System.Collections.Generic;


using app = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Core = Autodesk.AutoCAD.ApplicationServices.Core;
using acDbg = Autodesk.AutoCAD.DatabaseServices;

namespace Sections
{
    public partial class Setpf : Form
    {
        /// <summary>
        /// Stays null until a section selection prompt succeeds.
        /// </summary>
        public PromptSelectionResult SectionSelection;
        public Setpf()
        {
            InitializeComponent();
            LSbox2.Items.Clear();
            comboBox1.Items.Clear();


            LSbox1.Items.Clear();
        }


        /// <summary>
        /// Meant to be called after the form closes. PFselID is a position in LSbox2, whose items
        /// follow the order of the alignment's GetProfileIds(), so the caller can map it back to a
        /// profile.
        /// </summary>
        public void PFselID(ref int PFselID, ref int ALselID, ref PromptSelectionResult sectionSelection)
        {

            // Either index is -1 when nothing is selected. ALselID is the picked alignment's
            // index in the drawing's alignment list.
            PFselID = LSbox2.SelectedIndex;
            // Tag is set just before the single item is selected, so a non-negative SelectedIndex
            // means Tag already holds the alignment index, which is -1 if IndexOf does not find
            // it.
            ALselID = comboBox1.SelectedIndex < 0 ? -1 : (int)comboBox1.Tag;

            sectionSelection = SectionSelection;

        }


        private void okbtn_Click(object sender, EventArgs e)
        {
            // The caller checks for OK before trusting the values from PFselID.
            DialogResult = DialogResult.OK;
            Close();
        }


        private void Setpf_Load(object sender, EventArgs e)
        {

        }

        private void comboBox1_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void btnselALG_Click(object sender, EventArgs e)
        {



            // Both lists are cleared before prompting, so a cancelled pick leaves them empty and
            // PFselID then returns -1 for both indices.
            LSbox2.Items.Clear();
            comboBox1.Items.Clear();



            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;

            var civilDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = Core.Application.DocumentManager.MdiActiveDocument.Database;

            PromptEntityOptions opts = new PromptEntityOptions("\nSelect an Alignment");
            opts.SetRejectMessage("\nObject must be an alignment.");
            opts.AddAllowedClass(typeof(Autodesk.Civil.DatabaseServices.Alignment), false);


            PromptEntityResult result = ed.GetEntity(opts);
            if (result.Status != PromptStatus.OK) return;
            ObjectId objId = result.ObjectId;


            using (Autodesk.AutoCAD.DatabaseServices.Transaction acTrans = db.TransactionManager.StartTransaction())
            {
                try
                {
                    var align = acTrans.GetObject(objId, OpenMode.ForRead) as Autodesk.Civil.DatabaseServices.Alignment;
                    comboBox1.Items.Add(align.Name);
                    // The index in the drawing's alignment list is kept here instead of in the
                    // combo box, which only ever holds this one name.
                    comboBox1.Tag = civilDoc.GetAlignmentIds().IndexOf(objId);
                    comboBox1.SelectedIndex = 0;

                    // Returning here leaves the profile list empty; the using block still disposes
                    // the transaction.
                    if (align.GetProfileIds() == null) { return; }

                    ObjectIdCollection profileIds = align.GetProfileIds();

                    List<string> profileNames = new List<string>();

                    for (int i = 0; i < profileIds.Count; i++)
                    {

                        // Profiles are read in collection order, so each name's position in LSbox2
                        // matches its position in GetProfileIds().
                        var profile = acTrans.GetObject(align.GetProfileIds()[i], OpenMode.ForWrite) as Autodesk.Civil.DatabaseServices.Profile;


                        profileNames.Add(profile.Name);

                    }


                    LSbox2.Items.AddRange(profileNames.ToArray());

                }
                catch (System.Exception ex)
                { ed.WriteMessage("\n" + ex.Message); }





                // Reached even when an exception was caught and written to the command line.
                acTrans.Commit();
            }



        }

        private void btnSelSecs_Click(object sender, EventArgs e)
        {








            Editor ed = app.DocumentManager.MdiActiveDocument.Editor;

            var civilDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = Core.Application.DocumentManager.MdiActiveDocument.Database;



            PromptSelectionOptions selectionOptions = new PromptSelectionOptions();
            // With duplicates disallowed, picking the same object twice does not repeat its label.
            selectionOptions.AllowDuplicates = false;
            selectionOptions.AllowSubSelections = true;

            PromptSelectionResult selection = ed.GetSelection(selectionOptions);

            if (selection.Status != PromptStatus.OK) return;
            // The whole selection is kept for the caller, including objects that are not sections.
            // A cancelled prompt returns above and leaves the previous selection and its list.
            LSbox1.Items.Clear();
            SectionSelection = selection;

            using (Autodesk.AutoCAD.DatabaseServices.Transaction acTrans = db.TransactionManager.StartTransaction())
            {

                try
                {
                    // Sized to the whole selection because non-section objects are only known
                    // after opening each one.
                    double[] stations = new double[selection.Value.Count];
                    int sectionCount = 0;
                    string label = "";
                    List<string> labels = new List<string>();
                    for (int i = 0; i < selection.Value.Count; i++)
                    {
                        ObjectId objID = selection.Value[i].ObjectId;



                        var sec = acTrans.GetObject(objID, OpenMode.ForRead) as Autodesk.Civil.DatabaseServices.Section;
                        if(sec==null){}else{
                        // sectionCount counts only objects that are sections, so list numbers stay
                        // consecutive. stations is indexed by i, so slots for non-section objects stay
                        // 0.
                        sectionCount = sectionCount + 1;
                         Autodesk.Civil.DatabaseServices.SectionPointCollection secpts = sec.SectionPoints;
                        stations[i] = sec.Station;

                        // Splits the station into kilometres and the remainder: 12345.678 gives
                        // Floor(12.345678) = 12 and 12345.678 - 12000 = 345.678, so the third
                        // section reads "3   STA =12+345.678". A station of -250 gives -1 and
                        // 750.000.
                        double metres = stations[i] - System.Math.Floor(stations[i] / 1000) * 1000;
                        
                            label = Convert.ToString(sectionCount) + "   STA =" + Convert.ToString(System.Math.Floor(stations[i] / 1000)) + "+" + metres.ToString("F3");
                        labels.Add(label);
                        }





                    }
                    // Labels are added in selection order, so LSbox1 follows the order the objects
                    // were picked.
                    for (int i = 0; i < labels.Count; i++)
                    {
                        LSbox1.Items.Add(labels[i]);
                    }

                }
                catch (System.Exception ex)
                { ed.WriteMessage("\n" + ex.Message); }

                acTrans.Commit();

            }
        }
    }
}
