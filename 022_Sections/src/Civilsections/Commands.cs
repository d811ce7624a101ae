using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.IO;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AECC.Interop.UiLand.Base;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.Civil.Settings;
using Autodesk.Civil.Windows;

namespace Civilsections

{
    public class Commands
    {
        IAcadApplication acadApp = null;
        IAeccApplication m_oAeccApp = null;
        IAeccDocument m_oAeccDoc = null;
        IAeccDatabase m_oAeccDb = null;
        string m_sAcadProdID = "AutoCAD.Application";
        string m_sAeccAppProgId = "AeccXUiLand.AeccApplication.10.5";
        StreamReader filereader;
        StreamWriter filewriter;
        [CommandMethod("CreateSectionFromSTALR")] // This method can have any name
        public void cmdSectionFromStation()
        {
            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            CivilDocument civilDoc = CivilApplication.ActiveDocument;
            Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                try
                {
                    string PathName;
                    DialogResult result = DialogResult.None;
                    using (OpenFileDialog openFileDialog = new OpenFileDialog())
                    {
                        openFileDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
                        openFileDialog.FilterIndex = 1;
                        result = openFileDialog.ShowDialog();
                        PathName = openFileDialog.FileName;//gets the path to display  
                    }
                    if (result == DialogResult.OK)
                    {
                        try
                        {
                            //open the selected file to read   
                            FileStream file1 = new FileStream(PathName, FileMode.Open, FileAccess.Read);
                            //initialize the StreamReader to read the file
                            filereader = new StreamReader(file1);
                            string Source = filereader.ReadToEnd();
                            char[] splitter = { '\n' };
                            string[] lines = Source.Split(',', '\n');
                            Source = Source.Replace('\n', '\r');
                            char[] carriagebreak = { '\r' };
                            string[] entities = Source.Split(carriagebreak, StringSplitOptions.RemoveEmptyEntries);
                            int N1 = entities.Length;
                            // The column count comes from the first line only; a later line with
                            // fewer commas throws when copied, and extra columns are dropped.
                            int N2 = entities[0].Split(',').Length;
                            string[,] SETS = new string[N1, N2];
                            for (int ss = 0; ss < N1; ss++)
                            {
                                string[] holder = entities[ss].Split(',');
                                for (int kk = 0; kk < N2; kk++)
                                {
                                    SETS[ss, kk] = holder[kk];
                                }
                            }
                            try
                            {
                                // Civil 3D's COM objects are reached through the running AutoCAD
                                // instance; if this fails, the error is printed and the later use
                                // of m_oAeccDoc throws.
                                acadApp = (IAcadApplication)Marshal.GetActiveObject(m_sAcadProdID);

                                if (acadApp != null)
                                {
                                    m_oAeccApp = (IAeccApplication)acadApp.GetInterfaceObject(m_sAeccAppProgId);
                                    m_oAeccDoc = (IAeccDocument)m_oAeccApp.ActiveDocument;
                                    m_oAeccDb = (IAeccDatabase)m_oAeccDoc.Database;
                                }
                            }
                            catch (System.Exception ex)
                            {
                                ed.WriteMessage(ex.Message);
                            }
                            PromptEntityOptions opts = new PromptEntityOptions("\nSelect an alignment: ");
                            opts.SetRejectMessage("\nOnly alignments");
                            opts.AddAllowedClass(typeof(Alignment), false);
                            PromptEntityResult res = ed.GetEntity(opts);
                            // Cancelling the pick leaves the command; the finally below closes the
                            // file reader.
                            if (res.Status != PromptStatus.OK) return;
                            ObjectId AlignId = res.ObjectId;
                            Alignment AlignObj = tr.GetObject(AlignId, OpenMode.ForWrite) as Alignment;
                            ObjectId SampleGrpID = SampleLineGroup.Create("SampleLineGroup for" + AlignObj.Name.ToString(), AlignObj.ObjectId);
                            SampleLineGroup SampleGroup = tr.GetObject(SampleGrpID, OpenMode.ForWrite) as SampleLineGroup;
                            int aligngnum = -1;
                            // The COM alignment is found by matching its ObjectID with the managed
                            // id's OldId; with no match, as for an alignment in a site, the index
                            // stays -1 and Item fails instead of taking another alignment.
                            for (int k = 0; k <= m_oAeccDoc.AlignmentsSiteless.Count - 1; k++)
                            {
                                if (m_oAeccDoc.AlignmentsSiteless.Item(k).ObjectID.ToString() == AlignId.OldId.ToString())
                                {
                                    aligngnum = k;
                                }
                            }
                            // Sample lines are added to the sample line group created just above.
                            IAeccAlignment AECCAlign = m_oAeccDoc.AlignmentsSiteless.Item(aligngnum);
                            for (int k = 0; k < N1; k++)
                            {
                                // Each row of the file gives station, left width and right width,
                                // in that order, and all three must parse as numbers or Convert
                                // throws.
                                IAeccSampleLine SAMPLE = AECCAlign.SampleLineGroups.Item(SampleGroup.Name).SampleLines.AddByStation(AECCAlign.Name.ToString() + "At Station:" + SETS[k, 0], Convert.ToDouble(SETS[k, 0]), Convert.ToDouble(SETS[k, 1]), Convert.ToDouble(SETS[k, 2]));
                            }
                        }

                        catch (IOException)
                        {
                            MessageBox.Show("Error reading from file", "File error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }
                        finally
                        {
                            filereader?.Close();
                        }




                    }
                }
                catch (System.Exception ex)
                {
                    ed.WriteMessage("\n" + ex.Message);
                }
                // The transaction is committed even after an error is caught, so objects made
                // before the failure are kept.
                tr.Commit();
            }//end using

        }
        [CommandMethod("CreateSectionFromFile")] // This method can have any name
        public void cmdSectionFromfile()
        {
            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            CivilDocument civilDoc = CivilApplication.ActiveDocument;
            Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                try
                {
                    string PathName;
                    DialogResult result = DialogResult.None;
                    using (OpenFileDialog openFileDialog = new OpenFileDialog())
                    {
                        openFileDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
                        openFileDialog.FilterIndex = 1;
                        result = openFileDialog.ShowDialog();
                        PathName = openFileDialog.FileName;//gets the path to display  
                    }
                    if (result == DialogResult.OK)
                    {
                        try
                        {
                            //open the selected file to read   
                            FileStream file1 = new FileStream(PathName, FileMode.Open, FileAccess.Read);
                            //initialize the StreamReader to read the file
                            filereader = new StreamReader(file1);
                            string Source = filereader.ReadToEnd();
                            char[] splitter = { '\n', ' ', ' ' };
                            string[] lines = Source.Split(splitter);
                            // Newlines become carriage returns and spaces are also splitters, so
                            // CRLF, LF and space-separated files all yield one token per value
                            // with blanks removed.
                            Source = Source.Replace('\n', '\r');
                            char[] carriagebreak = { '\r', ' ' };
                            string[] entities = Source.Split(carriagebreak, StringSplitOptions.RemoveEmptyEntries);
                            int N1 = entities.Length;
                            List<int> IDNums = new List<int>(); //IDs for the chainage
                            for (int t = 0; t < N1; t++)
                            {
                                if (entities[t].IndexOf("chainage") != -1)
                                {
                                    IDNums.Add(t);
                                }
                            }
                            int[] IDs = IDNums.ToArray();
                            //declare some elements
                            double[] X1 = new double[IDs.Length]; //Inital X val
                            double[] MIN = new double[IDs.Length];
                            // MIN and MAX start from the first value after the first header; only
                            // the first block is seeded, the others start at zero, so zero is
                            // always inside their range.
                            MIN[0] = Convert.ToDouble(entities[1]);
                            double[] MAX = new double[IDs.Length];
                            MAX[0] = Convert.ToDouble(entities[1]);
                            int n1 = 0;
                            int row = 0;
                            int n2;
                            int kk = 0;
                            int n3 = 0;
                            // Each pair is two entities and each header one, so (entities -
                            // headers) / 2 is the number of offset/elevation rows.
                            string[,] SETS = new string[(entities.Length - IDs.Length) / 2, 3];
                            // The loop advances through headers by n1 and stops through the break
                            // once the last chainage block is read.
                            for (n2 = IDs[n1]; n2 < entities.Length; n2 = IDs[n1])
                            {
                                //if statement to chcek if this is the last ID
                                if (n1 < (IDs.Length - 1))
                                {
                                    // n3 is the index just before the next chainage header, or the
                                    // last entity for the final block; the inner loop reads
                                    // station pairs from n2+1 up to n3.
                                    n3 = IDs[n1 + 1] - IDs[n1] - 1 + n2;
                                }
                                else { n3 = entities.Length - 1; }
                                //end if
                                if (n2 == IDs[n1])
                                {
                                    // Each chainage block is a header followed by offset/elevation
                                    // pairs, so k steps by two and reads entries k+1 and k+2.
                                    for (int k = n2; k < n3; k = k + 2)
                                    {

                                        // Remove(0, 8) strips the eight characters of the word
                                        // "chainage", leaving the station number that follows it.
                                        X1[kk] = Convert.ToDouble(entities[n2].Remove(0, 8));
                                        SETS[row, 0] = entities[n2].Remove(0, 8);
                                        SETS[row, 1] = entities[k + 1];
                                        SETS[row, 2] = entities[k + 2];
                                        //fnd min and max    
                                        if (Convert.ToDouble(SETS[row, 1]) <= MIN[kk])
                                        {
                                            MIN[kk] = Convert.ToDouble(SETS[row, 1]);
                                        }
                                        if (Convert.ToDouble(SETS[row, 1]) >= MAX[kk])
                                        {
                                            MAX[kk] = Convert.ToDouble(SETS[row, 1]);
                                        }
                                        row++;
                                    }

                                    n1++; //onto the next chainage
                                    if (n1 == IDs.Length)
                                    {
                                        break;
                                    }
                                }
                                kk++;
                            }
                            //Select the Click an alignment 
                            PromptEntityOptions opts = new PromptEntityOptions("\nSelect an Alignment");
                            opts.SetRejectMessage("\nObject must be an alignment.");
                            opts.AddAllowedClass(typeof(Alignment), false);
                            // The status of the pick is not checked, so a cancelled pick gives an
                            // empty id and the later object access throws.
                            ObjectId AlignId = ed.GetEntity(opts).ObjectId;
                            Alignment AlignObj = tr.GetObject(AlignId, OpenMode.ForRead) as Alignment;
                            //Setting up the Cogo Points Stuff
                            CogoPointCollection coPointColObj = civilDoc.CogoPoints;
                            Point3dCollection p3dcOjb = new Point3dCollection();
                            //point style
                            ObjectId STYLEID = civilDoc.Styles.PointStyles.Add("Sampled Style");
                            ObjectId TESTID = civilDoc.PointGroups.Add("Sampling Points for" + AlignObj.Name.ToString());
                            PointGroup GPointColObjh = TESTID.GetObject(OpenMode.ForWrite) as PointGroup;
                            double XVAL = 0;
                            double YVAL = 0;
                            //point to be used
                            for (int k = 0; k <= SETS.Length / 3 - 1; k++)
                            {
                                double val1 = Convert.ToDouble(SETS[k, 0]);
                                double val2 = Convert.ToDouble(SETS[k, 1]);
                                double val3 = Convert.ToDouble(SETS[k, 2]);
                                //convert offset and stations to east north
                                AlignObj.PointLocation(val1, val2, ref XVAL, ref YVAL);
                                Point3d p3d = new Point3d(XVAL, YVAL, val3);
                                ObjectId ADDID = coPointColObj.Add(p3d, "Sampled By File" + AlignObj.Name.ToString(), true);
                            }
                            //point group query time
                            StandardPointGroupQuery cogoQuery = new StandardPointGroupQuery();
                            // The query matches raw descriptions equal to "Sampled By File" plus
                            // the alignment name, the description the points above are added with,
                            // so the group holds this alignment's sampled points.
                            cogoQuery.IncludeRawDescriptions = "Sampled By File" + AlignObj.Name.ToString();
                            PointGroup pointGroup1 = TESTID.GetObject(OpenMode.ForWrite) as PointGroup;
                            pointGroup1.SetQuery(cogoQuery);
                            //making the TIN
                            SettingsPoint PTSETTINGS = civilDoc.Settings.GetSettings<SettingsPoint>();
                            ObjectId SSID = civilDoc.Styles.SurfaceStyles[0];
                            ObjectId TINID = TinSurface.Create("Sampled Surface " + AlignObj.Name.ToString(), SSID);
                            TinSurface TINOBJ = TINID.GetObject(OpenMode.ForWrite) as TinSurface;
                            // The surface is built from the point group, so its content follows
                            // whatever the group query includes.
                            TINOBJ.PointGroupsDefinition.AddPointGroup(TESTID);
                            //AECC
                            try
                            {
                                acadApp = (IAcadApplication)Marshal.GetActiveObject(m_sAcadProdID);

                                if (acadApp != null)
                                {
                                    m_oAeccApp = (IAeccApplication)acadApp.GetInterfaceObject(m_sAeccAppProgId);
                                    m_oAeccDoc = (IAeccDocument)m_oAeccApp.ActiveDocument;
                                    m_oAeccDb = (IAeccDatabase)m_oAeccDoc.Database;
                                }
                            }
                            catch (System.Exception ex)
                            {
                                ed.WriteMessage(ex.Message);
                            }
                            // With no match, as for an alignment in a site, Item(-1) fails instead
                            // of taking another alignment.
                            int aligngnum = -1;
                            for (int k = 0; k <= m_oAeccDoc.AlignmentsSiteless.Count - 1; k++)
                            {
                                if (m_oAeccDoc.AlignmentsSiteless.Item(k).ObjectID.ToString() == AlignId.OldId.ToString())
                                {
                                    aligngnum = k;
                                }
                            }
                            IAeccAlignment alignment = m_oAeccDoc.AlignmentsSiteless.Item(aligngnum);
                            IAeccSampleLineStyle sampleLineStyle = m_oAeccDoc.SampleLineStyles[0];
                            IAeccSectionStyle sectionStyle = m_oAeccDoc.SectionStyles[0];
                            //create another samplelinegroup
                            ObjectId SampleGrpID = SampleLineGroup.Create("My SampleLineGroup" + AlignObj.Name.ToString(), AlignObj.ObjectId);
                            SampleLineGroup SampleGroup = tr.GetObject(SampleGrpID, OpenMode.ForWrite) as SampleLineGroup;
                            for (int k = 0; k <= X1.Length - 1; k++)
                            {
                                // The left swath is -MIN, so a leftmost offset of -12.5 gives a
                                // 12.5 left width, and MAX is the right width.
                                IAeccSampleLine aeccSampleLine = alignment.SampleLineGroups.Item(SampleGroup.Name).SampleLines.AddByStation("Sampled stations at:" + X1[k] + AlignObj.Name.ToString(), X1[k], -1 * MIN[k], MAX[k]);
                            }
                            SectionSourceCollection SectionSources = SampleGroup.GetSectionSources();
                            foreach (SectionSource Sources in SectionSources)
                            {
                                // Sources whose id equals the new surface are marked as sampled so
                                // sections are cut from that surface.
                                if (Sources.SourceId.Equals(TINID))
                                {
                                    TINID = Sources.SourceId;
                                    TinSurface SurfaceObj = tr.GetObject(Sources.SourceId, OpenMode.ForRead) as TinSurface;
                                    Sources.IsSampled = true;
                                }
                            }

                        }
                        catch (IOException)
                        {
                            MessageBox.Show("Error reading from file", "File error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }
                        finally
                        {
                            filereader?.Close();
                        }
                    }

                }
                catch (System.Exception ex)
                {
                    ed.WriteMessage("\n" + ex.Message);
                }
                tr.Commit();
            }//end using

        }
        [CommandMethod("ExportSection2Chainage")] // This method can have any name
        public void cmdexportsection()
        {
            Editor Editor24 = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            CivilDocument CivilDocument24 = CivilApplication.ActiveDocument;
            Database Database24 = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction Transaction24 = Database24.TransactionManager.StartTransaction())
            {
                try
                {
                    PromptSelectionOptions PromptSelectionOptions24 = new PromptSelectionOptions();
                    PromptSelectionOptions24.AllowDuplicates = false;
                    PromptSelectionOptions24.AllowSubSelections = true;
                    PromptSelectionResult PromptSelectionResult24 = Editor24.GetSelection(PromptSelectionOptions24);
                    if (PromptSelectionResult24.Status != PromptStatus.OK) return;
                    // Selected objects that are not sections are skipped, leaving their station
                    // slot at zero.
                    double[] SAMPLESTATIONS = new double[PromptSelectionResult24.Value.Count];
                    List<string> OUTPTUARR = new List<string>();
                    for (int k = 0; k < PromptSelectionResult24.Value.Count; k++)
                    {
                        ObjectId SECTIONID = PromptSelectionResult24.Value[k].ObjectId;
                        Autodesk.Civil.DatabaseServices.Section SECTIONOBJ = Transaction24.GetObject(SECTIONID, OpenMode.ForRead) as Autodesk.Civil.DatabaseServices.Section;
                        //a sections has the following properties: SectionData
                        if (SECTIONOBJ != null)
                        {
                            SectionPointCollection PTCOLLECT = SECTIONOBJ.SectionPoints;
                            SAMPLESTATIONS[k] = SECTIONOBJ.Station; //station of FOUND SECTION
                            // A line starting with "chainage" followed by the station begins each
                            // section's block, the layout the file import reads back.
                            OUTPTUARR.Add("chainage" + Convert.ToString(SAMPLESTATIONS[k]));
                            for (int j = 0; j < PTCOLLECT.Count; j++)
                            {
                                // Section point X is the offset and Y the elevation; both are
                                // written with three decimals, separated by two spaces.
                                string coords = Convert.ToString(PTCOLLECT.ToArray()[j].Location.X.ToString("F3")) + "  " + Convert.ToString(PTCOLLECT.ToArray()[j].Location.Y.ToString("F3"));
                                OUTPTUARR.Add(coords);
                            }
                        }
                    }
                    string PathNAME;
                    DialogResult RESULT1 = DialogResult.None;
                    using (SaveFileDialog SaveFileDialog1 = new SaveFileDialog())
                    {
                        SaveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
                        SaveFileDialog1.FilterIndex = 1;
                        RESULT1 = SaveFileDialog1.ShowDialog();
                        PathNAME = SaveFileDialog1.FileName;//gets the path to display  
                    }
                    if (RESULT1 == DialogResult.OK)
                    {
                        try
                        {
                            //open the selected file to write   
                            FileStream file1 = new FileStream(PathNAME, FileMode.Create, FileAccess.Write);
                            //initialize the StreamWriter to write the file
                            filewriter = new StreamWriter(file1);
                            // Output lines are written in the order the sections were selected.
                            for (int k = 0; k < OUTPTUARR.ToArray().Length; k++)
                            {
                                filewriter.WriteLine(OUTPTUARR[k]);
                            }
                            //close
                            filewriter.Close();
                        }
                        catch (IOException)
                        {
                            MessageBox.Show("Error writing to file", "File error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    Editor24.WriteMessage("\n" + ex.Message);
                }
                Transaction24.Commit();
            }
        }
        [CommandMethod("Exportsec2xyzoffsta")] // This method can have any name
        public void cmdexportsec2xyzoffsta()
        {
            Editor Editor24 = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            CivilDocument CivilDocument24 = CivilApplication.ActiveDocument;
            Database Database24 = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction Transaction24 = Database24.TransactionManager.StartTransaction())
            {
                try
                {
                    Sections.Setpf form1 = new Sections.Setpf();
                    // The form must close before its chosen profile, alignment and selection are
                    // read back.
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form1);
                    int UAL = 0;
                    int UPF = 0;
                    PromptSelectionResult PromptSelectionResult24 = null;
                    form1.PFselID(ref UPF, ref UAL, ref PromptSelectionResult24);
                    // UAL is the index of the alignment picked in the form in the drawing's
                    // alignment list.
                    ObjectId AlignIDS = CivilDocument24.GetAlignmentIds()[UAL];
                    Alignment ALIGN1 = Transaction24.GetObject(AlignIDS, OpenMode.ForRead) as Alignment;

                    // PromptSelectionResult24 comes back from the form; if no selection was made
                    // it stays null and reading Value throws here.
                    double[] SAMPLESTATIONS = new double[PromptSelectionResult24.Value.Count];
                    double east = 0;
                    double north = 0;
                    double res1 = 0;
                    double xui = 0;
                    double yui = 0;
                    int ccount = 0;
                    string holder = "";
                    List<string> OUTPTUARR = new List<string>();
                    for (int k = 0; k < PromptSelectionResult24.Value.Count; k++)
                    {
                        ObjectId SECTIONID = PromptSelectionResult24.Value[k].ObjectId;
                        Autodesk.Civil.DatabaseServices.Section SECTIONOBJ = Transaction24.GetObject(SECTIONID, OpenMode.ForRead) as Autodesk.Civil.DatabaseServices.Section;
                        //a sections has the following properties: SectionData
                        if (SECTIONOBJ != null)
                        {
                            ccount += 1;
                            SectionPointCollection PTCOLLECT = SECTIONOBJ.SectionPoints;
                            SAMPLESTATIONS[k] = SECTIONOBJ.Station; //station of FOUND SECTION
                            // res1 is the part of the station after whole thousands, so 12345.678
                            // gives res1 = 345.678 and the printed chainage is 12+345.678;
                            // Math.Floor keeps this right for negative stations too.
                            res1 = SAMPLESTATIONS[k] - Math.Floor(SAMPLESTATIONS[k] / 1000.0) * 1000.0;
                            ALIGN1.PointLocation(SAMPLESTATIONS[k], 0, ref east, ref north);
                            // The profile is picked by the index returned from the form, UPF,
                            // among this alignment's profiles; an index out of range throws and
                            // the outer catch reports it.
                            Profile ALIGNPROFILE = Transaction24.GetObject(ALIGN1.GetProfileIds()[UPF], OpenMode.ForWrite) as Profile;
                            double ELEVATION = ALIGNPROFILE.ElevationAt(SAMPLESTATIONS[k]);
                            // The first row for each section is its point on the centre line at
                            // offset zero, with the profile elevation there and the station in
                            // thousands+remainder form.
                            holder = Convert.ToString(ccount) + "," + Convert.ToString(east.ToString("F3")) + "," + Convert.ToString(north.ToString("F3")) + "," + Convert.ToString(ELEVATION.ToString("F3")) + ","+ Convert.ToString(Math.Floor(SAMPLESTATIONS[k] / 1000.0)) + "+" + res1.ToString("F3");
                            OUTPTUARR.Add(Convert.ToString(holder));
                            for (int j = 0; j < PTCOLLECT.Count; j++)
                            {
                                string DIRR = "Axis";
                                // ccount runs across all selected sections, so every output row,
                                // the per-section axis row included, carries one increasing
                                // number.
                                ccount += 1;
                                ALIGN1.PointLocation(SAMPLESTATIONS[k], PTCOLLECT.ToArray()[j].Location.X, ref xui, ref yui);
                                // Offsets below zero are tagged L and offsets above 0.001 are
                                // tagged R; anything from zero up to 0.001 counts as the axis and
                                // is skipped, though ccount has already been advanced for it, so
                                // numbering leaves a gap.
                                if (PTCOLLECT.ToArray()[j].Location.X < -0.00000000000000000001)
                                {
                                    DIRR = "L";
                                }
                                else if (PTCOLLECT.ToArray()[j].Location.X > 0.001)
                                {
                                    DIRR = "R";
                                }
                                else { continue; }
                                string coords = Convert.ToString(ccount) + "," + Convert.ToString(xui.ToString("F3")) + "," + Convert.ToString(yui.ToString("F3")) + "," + Convert.ToString(PTCOLLECT.ToArray()[j].Location.Y.ToString("F3")) + "," + DIRR;
                                OUTPTUARR.Add(Convert.ToString(coords));
                            }
                        }
                        else { continue; }
                    }
                    string PathNAME;
                    DialogResult RESULT1 = DialogResult.None;
                    using (SaveFileDialog SaveFileDialog1 = new SaveFileDialog())
                    {
                        SaveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
                        SaveFileDialog1.FilterIndex = 1;
                        RESULT1 = SaveFileDialog1.ShowDialog();
                        PathNAME = SaveFileDialog1.FileName;//gets the path to display  
                    }
                    if (RESULT1 == DialogResult.OK)
                    {
                        try
                        {
                            //open the selected file to write   
                            FileStream file1 = new FileStream(PathNAME, FileMode.Create, FileAccess.Write);
                            //initialize the StreamWriter to write the file
                            filewriter = new StreamWriter(file1);
                            for (int k = 0; k < OUTPTUARR.ToArray().Length; k++)
                            {
                                filewriter.WriteLine(OUTPTUARR[k]);
                            }
                            //close
                            filewriter.Close();
                        }
                        catch (IOException)
                        {
                            MessageBox.Show("Error writing to file", "File error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    Editor24.WriteMessage("\n" + ex.Message);
                }
                Transaction24.Commit();
            }
        }
    }
}
