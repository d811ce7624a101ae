/*
 * Defines four Civil 3D commands that move cross-section data between text files and the drawing.
 * The two import commands read a text file, let the user pick an alignment and add sample lines to
 * a new sample line group. They do this through the COM land API, reached by looking up the
 * running AutoCAD application and matching the managed alignment id with a COM alignment. The
 * file-block importer also turns offset/elevation pairs into COGO points, a point group and a TIN
 * surface, and marks that surface as a sampled section source. The two export commands read
 * selected section objects and write their points to a text file, either as chainage blocks of
 * offset/elevation pairs or as numbered easting, northing, elevation rows. Each command runs in
 * one transaction, and the COM handles and the file reader/writer live in instance fields that
 * each command reassigns before use.
 */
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
        /// <summary>
        /// COM handles for AutoCAD and for the Civil land application, document and database; they
        /// start null and are set only inside the import commands' lookup blocks, so when that
        /// lookup fails the later use of m_oAeccDoc meets null or whatever an earlier call on this
        /// instance left there.
        /// </summary>
        IAcadApplication acadApp = null;
        IAeccApplication m_oAeccApp = null;
        IAeccDocument m_oAeccDoc = null;
        IAeccDatabase m_oAeccDb = null;
        /// <summary>
        /// ProgIDs passed to Marshal.GetActiveObject and GetInterfaceObject to reach the running
        /// AutoCAD application and, through it, the Civil land application object.
        /// </summary>
        string m_sAcadProdID = "AutoCAD.Application";
        string m_sAeccAppProgId = "AeccXUiLand.AeccApplication.10.5";
        /// <summary>
        /// The import commands' finally blocks close the reader on every exit from their
        /// file-reading block; the export commands close the writer after all lines are written.
        /// </summary>
        StreamReader filereader;
        StreamWriter filewriter;
        /// <summary>
        /// Import command: reads comma-separated rows of station, left swath width and right swath
        /// width, asks for an alignment, creates a sample line group on it and adds one sample line
        /// per row through the COM API.
        /// </summary>
        [CommandMethod("CreateSectionFromSTALR")] // This method can have any name
        public void cmdSectionFromStation()
        {
            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            CivilDocument civilDoc = CivilApplication.ActiveDocument;
            Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;

            // One transaction covers the whole command and is committed at the end even after an
            // exception was caught, so objects made before a failure, such as the sample line
            // group, stay in the drawing.
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                try
                {
                    string pathName;
                    DialogResult result = DialogResult.None;
                    using (OpenFileDialog openFileDialog = new OpenFileDialog())
                    {
                        openFileDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
                        openFileDialog.FilterIndex = 1;
                        // ShowDialog blocks until the dialog closes; FileName is read before the
                        // dialog is disposed at the end of the using block.
                        result = openFileDialog.ShowDialog();
                        pathName = openFileDialog.FileName;//gets the path to display  
                    }
                    // Cancelling the dialog skips all work, and the empty transaction is still
                    // committed.
                    if (result == DialogResult.OK)
                    {
                        try
                        {
                            //open the selected file to read   
                            FileStream file1 = new FileStream(pathName, FileMode.Open, FileAccess.Read);
                            //initialize the StreamReader to read the file
                            filereader = new StreamReader(file1);
                            string source = filereader.ReadToEnd();
                            // The whole file is read at once; turning every line feed into a
                            // carriage return lets CRLF, LF and CR line ends split alike, and
                            // RemoveEmptyEntries drops the empty pieces that a CRLF pair leaves.
                            source = source.Replace('\n', '\r');
                            char[] carriagebreak = { '\r' };
                            string[] rows = source.Split(carriagebreak, StringSplitOptions.RemoveEmptyEntries);
                            int rowCount = rows.Length;
                            // The column count comes from the first row, so every row needs at
                            // least that many comma fields and extra fields are ignored; a shorter
                            // row, or an empty file where rows[0] does not exist, throws
                            // IndexOutOfRangeException into the outer catch.
                            int columnCount = rows[0].Split(',').Length;
                            // Only columns 0 to 2 are used later, as station, left swath and right
                            // swath, so a row 120.5,10,12 becomes one sample line at station 120.5
                            // reaching 10 to the left and 12 to the right.
                            string[,] values = new string[rowCount, columnCount];
                            for (int ss = 0; ss < rowCount; ss++)
                            {
                                string[] fields = rows[ss].Split(',');
                                for (int kk = 0; kk < columnCount; kk++)
                                {
                                    values[ss, kk] = fields[kk];
                                }
                            }
                            try
                            {
                                // Attaches to the AutoCAD instance already running, asks it for
                                // the Civil land application, then takes that application's active
                                // document and database; a failure is only written to the command
                                // line and the command goes on.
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
                            // Passing false for exact match lets classes derived from Alignment
                            // through as well.
                            opts.AddAllowedClass(typeof(Alignment), false);
                            PromptEntityResult res = ed.GetEntity(opts);
                            // Cancelling the pick leaves the command; the finally below closes the
                            // file reader.
                            if (res.Status != PromptStatus.OK) return;
                            ObjectId AlignId = res.ObjectId;
                            Alignment AlignObj = tr.GetObject(AlignId, OpenMode.ForWrite) as Alignment;
                            // The managed group is created here, and the COM call below finds the
                            // same group by name through the COM alignment, so both must see the
                            // identical name.
                            ObjectId SampleGrpID = SampleLineGroup.Create("SampleLineGroup for" + AlignObj.Name, AlignObj.ObjectId);
                            SampleLineGroup SampleGroup = tr.GetObject(SampleGrpID, OpenMode.ForWrite) as SampleLineGroup;
                            int alignmentIndex = -1;
                            // The COM alignment is found by matching its ObjectID with the managed
                            // id's OldId; with no match, as for an alignment in a site, the index
                            // stays -1 and Item fails instead of taking another alignment.
                            for (int k = 0; k <= m_oAeccDoc.AlignmentsSiteless.Count - 1; k++)
                            {
                                // Both ids are compared as strings of the old-style integer id;
                                // the loop does not stop at a match, so the last matching index
                                // wins.
                                if (m_oAeccDoc.AlignmentsSiteless.Item(k).ObjectID.ToString() == AlignId.OldId.ToString())
                                {
                                    alignmentIndex = k;
                                }
                            }
                            // Sample lines are added to the sample line group created just above.
                            IAeccAlignment AECCAlign = m_oAeccDoc.AlignmentsSiteless.Item(alignmentIndex);
                            for (int k = 0; k < rowCount; k++)
                            {
                                // AddByStation takes name, station, left swath width and right
                                // swath width, so columns 0, 1 and 2 feed those in order, and the
                                // name joins the COM alignment name with the raw station text.
                                IAeccSampleLine sampleLine = AECCAlign.SampleLineGroups.Item(SampleGroup.Name).SampleLines.AddByStation(AECCAlign.Name + "At Station:" + values[k, 0], Convert.ToDouble(values[k, 0]), Convert.ToDouble(values[k, 1]), Convert.ToDouble(values[k, 2]));
                            }
                        }

                        catch (IOException)
                        {
                            // Only IOException gets this message box; parse and COM errors pass to
                            // the outer catch and appear on the command line.
                            MessageBox.Show("Error reading from file", "File error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }
                        finally
                        {
                            // The null-conditional call covers the first run on this instance,
                            // where the reader field is still null if opening the file failed.
                            filereader?.Close();
                        }




                    }
                }
                catch (System.Exception ex)
                {
                    // Errors from any step, including COM lookups and index failures, end up here
                    // as a command-line message, and the transaction is then committed.
                    ed.WriteMessage("\n" + ex.Message);
                }
                tr.Commit();
            }//end using

        }
        /// <summary>
        /// Import command: reads blocks of offset/elevation pairs, each headed by a chainage token.
        /// It turns every pair into a COGO point beside a picked alignment, builds a TIN from those
        /// points, adds one sample line per block wide enough for its offsets, and marks the
        /// surface as a section source to sample.
        /// </summary>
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
                    string pathName;
                    DialogResult result = DialogResult.None;
                    using (OpenFileDialog openFileDialog = new OpenFileDialog())
                    {
                        openFileDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
                        openFileDialog.FilterIndex = 1;
                        result = openFileDialog.ShowDialog();
                        pathName = openFileDialog.FileName;//gets the path to display  
                    }
                    // As in the station-list import, cancelling the dialog leaves the command with
                    // nothing created.
                    if (result == DialogResult.OK)
                    {
                        try
                        {
                            //open the selected file to read   
                            FileStream file1 = new FileStream(pathName, FileMode.Open, FileAccess.Read);
                            //initialize the StreamReader to read the file
                            filereader = new StreamReader(file1);
                            string source = filereader.ReadToEnd();
                            source = source.Replace('\n', '\r');
                            // Spaces split too, so the file is a flat stream of tokens; a header
                            // must be the word chainage joined to its station with no space, such
                            // as chainage120, and the two values of a pair may sit on one line or
                            // on separate lines.
                            char[] carriagebreak = { '\r', ' ' };
                            string[] tokens = source.Split(carriagebreak, StringSplitOptions.RemoveEmptyEntries);
                            int tokenCount = tokens.Length;
                            List<int> headerIndexList = new List<int>(); //indices of the chainage headers
                            for (int t = 0; t < tokenCount; t++)
                            {
                                // Any token containing chainage counts as a header; IndexOf with a
                                // string argument is case-sensitive.
                                if (tokens[t].IndexOf("chainage") != -1)
                                {
                                    headerIndexList.Add(t);
                                }
                            }
                            // For the tokens chainage100 -5 10.2 0 10.5 5 10.1 chainage120 -4 9.8
                            // 4 9.9, the header indices are 0 and 7.
                            int[] headerIndices = headerIndexList.ToArray();
                            //declare some elements
                            double[] stations = new double[headerIndices.Length]; //Inital X val
                            double[] minOffsets = new double[headerIndices.Length];
                            // minOffsets and maxOffsets start from the first value after the first header; only
                            // the first block is seeded, the others start at zero, so zero is
                            // always inside their range.
                            minOffsets[0] = Convert.ToDouble(tokens[1]);
                            double[] maxOffsets = new double[headerIndices.Length];
                            maxOffsets[0] = Convert.ToDouble(tokens[1]);
                            // block counts chainage blocks, row counts pairs written into values
                            // across all blocks, and stationIndex keeps pace with block; in the
                            // example, values has (14 - 2) / 2 = 6 rows, block 0 fills rows 0 to 2
                            // and block 1 fills rows 3 to 5.
                            int block = 0;
                            int row = 0;
                            int headerAt;
                            int stationIndex = 0;
                            int blockEnd = 0;
                            // Each pair is two tokens and each header one, so (tokens -
                            // headers) / 2 is the number of offset/elevation rows.
                            string[,] values = new string[(tokens.Length - headerIndices.Length) / 2, 3];
                            // The loop advances through headers by block and stops through the break
                            // once the last chainage block is read.
                            for (headerAt = headerIndices[block]; headerAt < tokens.Length; headerAt = headerIndices[block])
                            {
                                //if statement to chcek if this is the last ID
                                if (block < (headerIndices.Length - 1))
                                {
                                    // blockEnd is the index just before the next chainage header, or the
                                    // last entity for the final block; the inner loop reads
                                    // station pairs from headerAt+1 up to blockEnd.
                                    blockEnd = headerIndices[block + 1] - headerIndices[block] - 1 + headerAt;
                                }
                                else { blockEnd = tokens.Length - 1; }
                                //end if
                                if (headerAt == headerIndices[block])
                                {
                                    // k steps two tokens at a time from the header and reads the
                                    // pair at k+1 and k+2. In the example, block 0 has headerAt 0
                                    // and blockEnd 6, so k takes 0, 2 and 4 and reads tokens 1 to
                                    // 6; block 1 has headerAt 7 and blockEnd 13 and reads tokens 8
                                    // to 13.
                                    for (int k = headerAt; k < blockEnd; k = k + 2)
                                    {

                                        // Remove(0, 8) strips the eight letters of chainage, so
                                        // chainage120 gives 120; the value is set again on each
                                        // pass but does not change within a block.
                                        stations[stationIndex] = Convert.ToDouble(tokens[headerAt].Remove(0, 8));
                                        values[row, 0] = tokens[headerAt].Remove(0, 8);
                                        values[row, 1] = tokens[k + 1];
                                        values[row, 2] = tokens[k + 2];
                                        //fnd min and max    
                                        if (Convert.ToDouble(values[row, 1]) <= minOffsets[stationIndex])
                                        {
                                            minOffsets[stationIndex] = Convert.ToDouble(values[row, 1]);
                                        }
                                        if (Convert.ToDouble(values[row, 1]) >= maxOffsets[stationIndex])
                                        {
                                            maxOffsets[stationIndex] = Convert.ToDouble(values[row, 1]);
                                        }
                                        row++;
                                    }

                                    // Breaking after the last block leaves the loop before its
                                    // update step reloads headerIndices[block], which would index
                                    // past the end.
                                    block++; //onto the next chainage
                                    if (block == headerIndices.Length)
                                    {
                                        break;
                                    }
                                }
                                // stationIndex moves on with block, so both point at the next
                                // chainage when the loop reloads headerAt.
                                stationIndex++;
                            }
                            //Select the Click an alignment 
                            PromptEntityOptions opts = new PromptEntityOptions("\nSelect an Alignment");
                            opts.SetRejectMessage("\nObject must be an alignment.");
                            opts.AddAllowedClass(typeof(Alignment), false);
                            // When the pick is cancelled the returned id is null, GetObject throws
                            // and the outer catch reports it, so none of the points, group or
                            // surface below are made.
                            ObjectId AlignId = ed.GetEntity(opts).ObjectId;
                            // Read access is enough because the alignment only converts station
                            // and offset into plan positions.
                            Alignment AlignObj = tr.GetObject(AlignId, OpenMode.ForRead) as Alignment;
                            //Setting up the Cogo Points Stuff
                            CogoPointCollection cogoPoints = civilDoc.CogoPoints;
                            Point3dCollection points = new Point3dCollection();
                            //point style
                            ObjectId pointStyleId = civilDoc.Styles.PointStyles.Add("Sampled Style");
                            // The point group is created empty; its members come from the
                            // description query set after the points exist.
                            ObjectId pointGroupId = civilDoc.PointGroups.Add("Sampling Points for" + AlignObj.Name);
                            PointGroup samplingGroup = pointGroupId.GetObject(OpenMode.ForWrite) as PointGroup;
                            double east = 0;
                            double north = 0;
                            //point to be used
                            for (int k = 0; k <= values.Length / 3 - 1; k++)
                            {
                                double station = Convert.ToDouble(values[k, 0]);
                                double offset = Convert.ToDouble(values[k, 1]);
                                double elevation = Convert.ToDouble(values[k, 2]);
                                //convert offset and stations to east north
                                AlignObj.PointLocation(station, offset, ref east, ref north);
                                Point3d p3d = new Point3d(east, north, elevation);
                                // The true argument takes the next free point number; the
                                // description added here is the one the group query matches below.
                                ObjectId pointId = cogoPoints.Add(p3d, "Sampled By File" + AlignObj.Name, true);
                            }
                            //point group query time
                            StandardPointGroupQuery cogoQuery = new StandardPointGroupQuery();
                            // The query matches raw descriptions equal to "Sampled By File" plus
                            // the alignment name, the description the points above are added with,
                            // so the group holds this alignment's sampled points.
                            cogoQuery.IncludeRawDescriptions = "Sampled By File" + AlignObj.Name;
                            PointGroup pointGroup = pointGroupId.GetObject(OpenMode.ForWrite) as PointGroup;
                            // The query goes onto the group, and the surface definition below then
                            // takes its points from that group.
                            pointGroup.SetQuery(cogoQuery);
                            //making the TIN
                            SettingsPoint pointSettings = civilDoc.Settings.GetSettings<SettingsPoint>();
                            // The drawing's first surface style is taken; a drawing with no
                            // surface styles throws here.
                            ObjectId surfaceStyleId = civilDoc.Styles.SurfaceStyles[0];
                            ObjectId surfaceId = TinSurface.Create("Sampled Surface " + AlignObj.Name, surfaceStyleId);
                            TinSurface surface = surfaceId.GetObject(OpenMode.ForWrite) as TinSurface;
                            // Adding the point group to the surface definition makes the TIN
                            // triangulate the sampled points.
                            surface.PointGroupsDefinition.AddPointGroup(pointGroupId);
                            //AECC
                            try
                            {
                                // This is the same COM lookup as in the station-list import, but
                                // it runs after the points, group and surface are made, so a
                                // failure from here on still leaves those objects in the committed
                                // drawing.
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
                            int alignmentIndex = -1;
                            // Matches the COM alignment by old id as in the station-list import;
                            // the last match wins.
                            for (int k = 0; k <= m_oAeccDoc.AlignmentsSiteless.Count - 1; k++)
                            {
                                if (m_oAeccDoc.AlignmentsSiteless.Item(k).ObjectID.ToString() == AlignId.OldId.ToString())
                                {
                                    alignmentIndex = k;
                                }
                            }
                            IAeccAlignment alignment = m_oAeccDoc.AlignmentsSiteless.Item(alignmentIndex);
                            IAeccSampleLineStyle sampleLineStyle = m_oAeccDoc.SampleLineStyles[0];
                            IAeccSectionStyle sectionStyle = m_oAeccDoc.SectionStyles[0];
                            //create another samplelinegroup
                            ObjectId SampleGrpID = SampleLineGroup.Create("My SampleLineGroup" + AlignObj.Name, AlignObj.ObjectId);
                            SampleLineGroup SampleGroup = tr.GetObject(SampleGrpID, OpenMode.ForWrite) as SampleLineGroup;
                            // Adds one sample line per chainage block in file order; in the
                            // example, stations 100 and 120 get swaths of 5 and 4 on each side.
                            for (int k = 0; k <= stations.Length - 1; k++)
                            {
                                // The left swath is -minOffsets, so a leftmost offset of -12.5 gives a
                                // 12.5 left width, and maxOffsets is the right width.
                                IAeccSampleLine aeccSampleLine = alignment.SampleLineGroups.Item(SampleGroup.Name).SampleLines.AddByStation("Sampled stations at:" + stations[k] + AlignObj.Name, stations[k], -1 * minOffsets[k], maxOffsets[k]);
                            }
                            // Section sources are read after the sample lines exist; only the
                            // source whose id equals the TIN made above is switched to sampled,
                            // and other sources keep their setting.
                            SectionSourceCollection sectionSources = SampleGroup.GetSectionSources();
                            foreach (SectionSource sectionSource in sectionSources)
                            {
                                if (sectionSource.SourceId.Equals(surfaceId))
                                {
                                    surfaceId = sectionSource.SourceId;
                                    TinSurface SurfaceObj = tr.GetObject(sectionSource.SourceId, OpenMode.ForRead) as TinSurface;
                                    sectionSource.IsSampled = true;
                                }
                            }

                        }
                        catch (IOException)
                        {
                            MessageBox.Show("Error reading from file", "File error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }
                        finally
                        {
                            // Closing runs on every exit from the block, including after the
                            // IOException message box.
                            filereader?.Close();
                        }
                    }

                }
                catch (System.Exception ex)
                {
                    // Parse, COM and Civil API errors from the steps above end here, and the
                    // transaction is then committed with whatever was already created.
                    ed.WriteMessage("\n" + ex.Message);
                }
                tr.Commit();
            }//end using

        }
        /// <summary>
        /// Export command: writes the points of the selected sections as text blocks in the form
        /// CreateSectionFromFile reads, a chainage header followed by offset/elevation pairs.
        /// </summary>
        [CommandMethod("ExportSection2Chainage")] // This method can have any name
        public void cmdexportsection()
        {
            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            CivilDocument civilDoc = CivilApplication.ActiveDocument;
            Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                try
                {
                    PromptSelectionOptions selectionOptions = new PromptSelectionOptions();
                    selectionOptions.AllowDuplicates = false;
                    // The selection may hold any entity type; entries that are not sections are
                    // passed over below.
                    selectionOptions.AllowSubSelections = true;
                    PromptSelectionResult selectionResult = ed.GetSelection(selectionOptions);
                    // Cancelling returns before the commit, so the transaction ends without
                    // committing; nothing has been changed by then.
                    if (selectionResult.Status != PromptStatus.OK) return;
                    // There is one slot per selected entity, so slots for non-section entities
                    // stay 0 and are not written.
                    double[] sampleStations = new double[selectionResult.Value.Count];
                    List<string> outputLines = new List<string>();
                    for (int k = 0; k < selectionResult.Value.Count; k++)
                    {
                        ObjectId sectionId = selectionResult.Value[k].ObjectId;
                        Autodesk.Civil.DatabaseServices.Section section = tr.GetObject(sectionId, OpenMode.ForRead) as Autodesk.Civil.DatabaseServices.Section;
                        //a sections has the following properties: SectionData
                        if (section != null)
                        {
                            SectionPointCollection sectionPoints = section.SectionPoints;
                            sampleStations[k] = section.Station; //station of FOUND SECTION
                            // The header joins chainage and the station with no space, formatted
                            // by Convert.ToString in the current culture, for example
                            // chainage120.5.
                            outputLines.Add("chainage" + Convert.ToString(sampleStations[k]));
                            for (int j = 0; j < sectionPoints.Count; j++)
                            {
                                // Each point's X is written as offset and Y as elevation, three
                                // decimals with two spaces between, so -5 and 10.2 become -5.000
                                // 10.200, which the import splits on spaces.
                                string coords = sectionPoints[j].Location.X.ToString("F3") + "  " + sectionPoints[j].Location.Y.ToString("F3");
                                outputLines.Add(coords);
                            }
                        }
                    }
                    // The save dialog comes after all lines are collected, so cancelling it
                    // discards them.
                    string pathName;
                    DialogResult result = DialogResult.None;
                    using (SaveFileDialog saveFileDialog = new SaveFileDialog())
                    {
                        saveFileDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
                        saveFileDialog.FilterIndex = 1;
                        result = saveFileDialog.ShowDialog();
                        pathName = saveFileDialog.FileName;//gets the path to display  
                    }
                    if (result == DialogResult.OK)
                    {
                        try
                        {
                            //open the selected file to write   
                            FileStream file1 = new FileStream(pathName, FileMode.Create, FileAccess.Write);
                            //initialize the StreamWriter to write the file
                            filewriter = new StreamWriter(file1);
                            for (int k = 0; k < outputLines.Count; k++)
                            {
                                filewriter.WriteLine(outputLines[k]);
                            }
                            //close
                            filewriter.Close();
                        }
                        catch (IOException)
                        {
                            // Only IOException shows this box; other errors go to the outer catch.
                            MessageBox.Show("Error writing to file", "File error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    ed.WriteMessage("\n" + ex.Message);
                }
                // The commit runs even though this command only reads from the drawing.
                tr.Commit();
            }
        }
        /// <summary>
        /// Export command: for sections chosen in a form, writes numbered comma-separated rows.
        /// Each section gets a centreline row with easting, northing, profile elevation and a
        /// kilometre+metre chainage, then one row per left or right section point with its plan
        /// position, elevation and side.
        /// </summary>
        [CommandMethod("Exportsec2xyzoffsta")] // This method can have any name
        public void cmdexportsec2xyzoffsta()
        {
            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            CivilDocument civilDoc = CivilApplication.ActiveDocument;
            Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                try
                {
                    // The Setpf form is shown modally through AutoCAD's ShowModalDialog; after it
                    // closes, PFselID hands back the profile index, the alignment index and the
                    // section selection made in it.
                    Sections.Setpf form1 = new Sections.Setpf();
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form1);
                    int alignmentIndex = 0;
                    int profileIndex = 0;
                    PromptSelectionResult selectionResult = null;
                    form1.PFselID(ref profileIndex, ref alignmentIndex, ref selectionResult);
                    // alignmentIndex is the index of the alignment picked in the form in the drawing's
                    // alignment list.
                    ObjectId alignId = civilDoc.GetAlignmentIds()[alignmentIndex];
                    // Every selected section is placed along this one alignment by its own
                    // station.
                    Alignment alignment = tr.GetObject(alignId, OpenMode.ForRead) as Alignment;

                    // selectionResult comes back from the form; if no selection was made
                    // it stays null and reading Value throws here.
                    double[] sampleStations = new double[selectionResult.Value.Count];
                    double east = 0;
                    double north = 0;
                    double stationRemainder = 0;
                    double pointEast = 0;
                    double pointNorth = 0;
                    int rowNumber = 0;
                    string centreRow = "";
                    List<string> outputLines = new List<string>();
                    for (int k = 0; k < selectionResult.Value.Count; k++)
                    {
                        ObjectId sectionId = selectionResult.Value[k].ObjectId;
                        Autodesk.Civil.DatabaseServices.Section section = tr.GetObject(sectionId, OpenMode.ForRead) as Autodesk.Civil.DatabaseServices.Section;
                        //a sections has the following properties: SectionData
                        if (section != null)
                        {
                            // The axis row of the first section is number 1.
                            rowNumber += 1;
                            SectionPointCollection sectionPoints = section.SectionPoints;
                            sampleStations[k] = section.Station; //station of FOUND SECTION
                            // stationRemainder is the part of the station after whole thousands, so 12345.678
                            // gives stationRemainder = 345.678 and the printed chainage is 12+345.678;
                            // Math.Floor keeps this right for negative stations too.
                            stationRemainder = sampleStations[k] - Math.Floor(sampleStations[k] / 1000.0) * 1000.0;
                            // Offset 0 gives the alignment's own position at the section's
                            // station, used for the axis row.
                            alignment.PointLocation(sampleStations[k], 0, ref east, ref north);
                            // The profile is picked by the index returned from the form, profileIndex,
                            // among this alignment's profiles; an index out of range throws and
                            // the outer catch reports it.
                            Profile profile = tr.GetObject(alignment.GetProfileIds()[profileIndex], OpenMode.ForWrite) as Profile;
                            // The axis elevation comes from the chosen profile, not from the
                            // section points.
                            double elevation = profile.ElevationAt(sampleStations[k]);
                            // The chainage splits into whole kilometres and remainder, so a
                            // station of 850 gives 0+850.000 and -250 gives -1+750.000, since the
                            // floor of -0.25 is -1.
                            centreRow = Convert.ToString(rowNumber) + "," + east.ToString("F3") + "," + north.ToString("F3") + "," + elevation.ToString("F3") + ","+ Convert.ToString(Math.Floor(sampleStations[k] / 1000.0)) + "+" + stationRemainder.ToString("F3");
                            outputLines.Add(centreRow);
                            for (int j = 0; j < sectionPoints.Count; j++)
                            {
                                string side = "Axis";
                                // rowNumber runs across all selected sections, so every output row,
                                // the per-section axis row included, carries one increasing
                                // number.
                                rowNumber += 1;
                                // Each point's X is used as offset at the section's station, so X
                                // -5 at station 100 gives the plan position 5 units off the
                                // alignment on the negative-offset side.
                                alignment.PointLocation(sampleStations[k], sectionPoints[j].Location.X, ref pointEast, ref pointNorth);
                                // Offsets below zero are tagged L and offsets above 0.001 are
                                // tagged R; anything from zero up to 0.001 counts as the axis and
                                // is skipped, though rowNumber has already been advanced for it, so
                                // numbering leaves a gap.
                                if (sectionPoints[j].Location.X < -0.00000000000000000001)
                                {
                                    side = "L";
                                }
                                else if (sectionPoints[j].Location.X > 0.001)
                                {
                                    side = "R";
                                }
                                else { continue; }
                                // Point rows hold number, easting, northing, section elevation and
                                // side, with no chainage column.
                                string coords = Convert.ToString(rowNumber) + "," + pointEast.ToString("F3") + "," + pointNorth.ToString("F3") + "," + sectionPoints[j].Location.Y.ToString("F3") + "," + side;
                                outputLines.Add(coords);
                            }
                        }
                        else { continue; }
                    }
                    // As in the other export, the file is chosen only after all rows are built.
                    string pathName;
                    DialogResult result = DialogResult.None;
                    using (SaveFileDialog saveFileDialog = new SaveFileDialog())
                    {
                        saveFileDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
                        saveFileDialog.FilterIndex = 1;
                        result = saveFileDialog.ShowDialog();
                        pathName = saveFileDialog.FileName;//gets the path to display  
                    }
                    if (result == DialogResult.OK)
                    {
                        try
                        {
                            //open the selected file to write   
                            FileStream file1 = new FileStream(pathName, FileMode.Create, FileAccess.Write);
                            //initialize the StreamWriter to write the file
                            filewriter = new StreamWriter(file1);
                            for (int k = 0; k < outputLines.Count; k++)
                            {
                                filewriter.WriteLine(outputLines[k]);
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
                    // Errors from the form result, the alignment or profile lookups and the
                    // section reads are reported here, and the transaction is then committed.
                    ed.WriteMessage("\n" + ex.Message);
                }
                tr.Commit();
            }
        }
    }
}
