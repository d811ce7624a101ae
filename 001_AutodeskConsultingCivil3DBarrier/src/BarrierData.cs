/*
 * Turns per-alignment barrier settings into drawing geometry. GetBarrierData reads each
 * alignment's settings from its extended data, or supplies defaults. ProcessBarriers later takes
 * the edited collection back: it erases objects tagged by an earlier run, writes settings onto
 * each alignment and builds each barrier. Building drapes the alignment as a feature line on a
 * surface and samples points along it at the post spacing. It then places post blocks, sweeps the
 * rail solids along those points, sets terminal blocks at both ends, and removes the temporary
 * feature line and sweep object. Entries are matched to alignments by name, and created blocks get
 * the same application XData tag so a later run can find and erase them.
 */
using System;
using System.Collections.ObjectModel;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Consulting.Civil3D.Barriers.Data;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Exception = Autodesk.AutoCAD.Runtime.Exception;
using Point3d = Autodesk.AutoCAD.Geometry.Point3d;
using Surface = Autodesk.Civil.DatabaseServices.Surface;
using Autodesk.AutoCAD.Colors;

namespace Autodesk.Consulting.Civil3D.Barriers
{
  public class BarrierData
    {
        /// <summary>
        /// Builds a Barrier for one alignment. An alignment carrying this application's XData has
        /// each field parsed from its tagged entry. Type must hold a BarrierType name for
        /// Enum.Parse, and the boolean and number entries must convert, or the call throws.
        /// Otherwise defaults are used: not a barrier, wire rope, 2.5 spacing, no post or
        /// terminals, layer 0.
        /// </summary>
        public static Barrier GetBarrierData(Alignment alignment)
        {
            Barrier barrier = new Barrier();

            if (alignment.GetXDataForApplication(XData.XDataAppName) != null)
            {
                barrier.Alignment = XData.ExtractXDataFromDbObject("Align:", alignment);
                barrier.IsBarrier = Convert.ToBoolean(XData.ExtractXDataFromDbObject("IsBarrier:", alignment));
                barrier.Type = (BarrierType)Enum.Parse(typeof(BarrierType), XData.ExtractXDataFromDbObject("Type:", alignment));
                barrier.Post = XData.ExtractXDataFromDbObject("Post:", alignment);
                barrier.PostSpacing = Convert.ToDouble(XData.ExtractXDataFromDbObject("PostSpacing:", alignment));
                barrier.TerminalLead = XData.ExtractXDataFromDbObject("TerminalLead:", alignment);
                barrier.TerminalTrail = XData.ExtractXDataFromDbObject("TerminalTrail:", alignment);
                barrier.Layer = XData.ExtractXDataFromDbObject("Layer:", alignment);
                barrier.FlipProfile = Convert.ToBoolean(XData.ExtractXDataFromDbObject("FlipProfile:", alignment));
            }
            else
            {
                barrier.Alignment = alignment.Name;
                barrier.IsBarrier = false;
                barrier.Type = BarrierType.WireRope;
                barrier.Post = "";
                barrier.PostSpacing = 2.5;
                barrier.TerminalLead = "";
                barrier.TerminalTrail = "";
                barrier.Layer = "0";
            }

            // The name is reset to the alignment's current name because SetAlignmentXData and
            // CreateBarrier find entries by comparing names. A name stored in XData before the
            // alignment was renamed would otherwise never match.
            if (barrier.Alignment != alignment.Name)
            {
                barrier.Alignment = alignment.Name;
            }

            return barrier;
        }

        /// <summary>
        /// Applies the edited collection to the drawing. Tagged objects are erased before anything
        /// is rebuilt, so running again replaces barriers instead of stacking copies. Each
        /// alignment then gets its settings stored as XData and, when marked as a barrier, its
        /// geometry built. An exception inside the locked section is written to the command line
        /// instead of propagating.
        /// </summary>
        internal static void ProcessBarriers(ObservableCollection<Barrier> barrierCollection)
    {
      Autodesk.AutoCAD.ApplicationServices.Document adocDWG = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
      Database dbDWG = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
      CivilDocument doc = CivilApplication.ActiveDocument;
      Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;

      // first erase earlier barrier objects
      XData.EraseObjectsWithXData(XData.XDataAppName, XData.XDataValue);
            try
            {
                using (adocDWG.LockDocument())
                {
                    using (Transaction tr = dbDWG.TransactionManager.StartTransaction())
                    {
                        DataReader dr = new DataReader();
                        Validations validations = new Validations();
                        DataContainer dataContainer = dr.Extract(adocDWG.Database, validations);
                        
                        foreach (Alignment alignment in dataContainer._alignmentList)
                        {
                            //set extended info for each alignment 
                            SetAlignmentXData(alignment, barrierCollection);
                            CreateBarrier(alignment, barrierCollection);
                        }
                        tr.Commit();
                    }
                }
            }
            catch (System.Exception ex)
            {
                adocDWG.Editor.WriteMessage(string.Format("Barrier Process failed: {0}\n", ex.Message));
            }
        }

        /// <summary>
        /// Writes settings onto the alignment from each collection entry whose name matches it. If
        /// two entries share a name, both write in turn and the later one is applied last.
        /// </summary>
        private static void SetAlignmentXData(Alignment alignment, ObservableCollection<Barrier> barrierCollection)
    {
        // find alignment
        foreach (Barrier barrier in barrierCollection)
        {
            if (barrier.Alignment == alignment.Name)
            {
                barrier.UpdateEntityXData(alignment);
            }
        }
    }

    /// <summary>
    /// Builds one barrier's geometry in its own transaction. A site is created first when the
    /// drawing has none, since the feature line is created in the first site. Returns early when no
    /// matching entry is marked as a barrier, or when the spacing is NaN, zero or negative.
    /// </summary>
    private static void CreateBarrier(Alignment alignment, ObservableCollection<Barrier> barrierCollection)
    {
      CivilDocument doc = CivilApplication.ActiveDocument;
      Document adocDWG = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
      Database dbDWG = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
      Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;

      // check for Site?
      ObjectIdCollection siteCollection = doc.GetSiteIds();
      if (siteCollection.Count < 1)
      {
        using (Transaction trans = dbDWG.TransactionManager.StartTransaction())
        {
          Site.Create(doc, "Site");
          trans.Commit();
        }
      }
      // reload in case site was added
      siteCollection.Clear();
      // Re-read so that index 0 refers to a site even when one was only just created above.
      siteCollection = doc.GetSiteIds();

      try
      {
        using (adocDWG.LockDocument())
        {
          using (Transaction tr = dbDWG.TransactionManager.StartTransaction())
          {
            // find Barrier Entry in barrierCollection
            Barrier barrier = new Barrier();
            foreach (Barrier entry in barrierCollection)
            {
              if (entry.Alignment == alignment.Name)
              {
                barrier = entry;
                break;
              }
            }
            // not a barrier, exit
            if (!barrier.IsBarrier)
            {
              return;
            }
            // get alignment polyline for feature line
            ObjectId idPoly = alignment.GetPolyline();

            // get surface, preferring a TIN surface whose name contains BARR
            ObjectIdCollection surfaceCollection = doc.GetSurfaceIds();
            // Falls back to the first surface in the drawing when none matches the BARR and TIN
            // test below.
            Surface surface = surfaceCollection[0].GetObject(OpenMode.ForRead) as Surface;
            foreach (ObjectId id in surfaceCollection)
            {
              Surface bSurface = tr.GetObject(id, OpenMode.ForRead) as Surface;
              if (bSurface.Name.ToUpper().Contains("BARR") && bSurface.GetType().ToString() == "Autodesk.Civil.DatabaseServices.TinSurface")
              {
                surface = bSurface;
                break;
              }
            }
            // test alignment to see if profile has flipped
            double x = 0;
            double y = 0;
            double bearing = 0;
            // Reads the direction at the start station, zero offset, as a bearing in radians.
            // After conversion, a start between 90 and 270 degrees exclusive sets FlipProfile: π
            // radians gives 180 and flips, while exactly 90 or 270 does not.
            alignment.PointLocation(alignment.StartingStation, 0, 0, ref x, ref y, ref bearing);
            double angleInDegrees = bearing * (180 / System.Math.PI);
            if (angleInDegrees > 90 && angleInDegrees < 270)
            {
              barrier.FlipProfile = true;
            }
            else
            {
              barrier.FlipProfile = false;
            }

            Guid guidF = System.Guid.NewGuid();
            // A fresh GUID keeps the feature line name unique between runs on the same alignment.
            ObjectId idFeature = FeatureLine.Create("AlignBarrier_" + alignment.Name + guidF.ToString(), idPoly, siteCollection[0]);
            FeatureLine featureLine = tr.GetObject(idFeature, OpenMode.ForWrite) as FeatureLine;
            // Drapes the feature line on the chosen surface so the sampled points carry ground
            // elevations.
            featureLine.AssignElevationsFromSurface(surface.ObjectId, true);
            idPoly.GetObject(OpenMode.ForWrite).Erase();
            if (double.IsNaN(barrier.PostSpacing) || barrier.PostSpacing <= 0)
            {
              return;
            }
            // create array along featureLine
            Point3dCollection ptColArray = GetFeaturelinePoints(featureLine, barrier.PostSpacing);
            if (barrier.Post != "")
            {
              AddBarrierPosts(barrier, featureLine);
            }

            SweptObject sweepObject = new SweptObject();
            // create the swept object
            sweepObject.CreateSweptObject(tr, barrier);
            // create the sweep path from the feature line points
            sweepObject.CreateSweptObjectPath(tr, ptColArray);
            // create the swept solids
            sweepObject.CreateSweptSolids(tr, barrier);
            // add terminals
            // firstly, lead start
            Point3d ptStartAlign = featureLine.GetPointAtParameter(0);
            Vector3d startDir = featureLine.GetFirstDerivative(ptStartAlign);
            // Angle of the start tangent measured from the X axis about Z; it becomes the lead
            // terminal's plan rotation.
            double startAngle = Vector3d.XAxis.GetAngleTo(startDir, Vector3d.ZAxis);
            Point3d ptEnd = ptColArray[ptColArray.Count - 1];
            double ptEndParam = featureLine.GetParameterAtPoint(ptEnd); 
            // The end tangent is sampled at a parameter 0.1 before the last point rather than at
            // the point itself.
            Vector3d endDir = featureLine.GetFirstDerivative(ptEndParam-0.1);
            double endAngle = Vector3d.XAxis.GetAngleTo(endDir, Vector3d.ZAxis);
            if (BlockExists(dbDWG, barrier.TerminalLead))
            {
              BlockReference brLead = AddBlockReference(barrier.TerminalLead, ptColArray[0], startAngle, barrier.Layer);
              XData.AddXDataToObject(brLead, XData.XDataAppName, XData.XDataValue);
              brLead.Layer = barrier.Layer;
              Point3d pt1 = featureLine.GetPointAtDist(0.1);
              Vector3d ptDir = ptColArray[0].GetVectorTo(pt1);
              Vector3d perpDir = ptDir.GetPerpendicularVector();
              // Tilts the lead block to the local grade, using the height change over the first
              // 0.1 of line. For example, Z 10.00 at the start and 9.99 at 0.1 gives atan(0.1) ≈
              // 0.0997 rad, applied about an axis perpendicular to the run through the start
              // point.
              double gradAngle = System.Math.Atan((ptColArray[0].Z - pt1.Z)/0.1);
              brLead.TransformBy(Matrix3d.Rotation(gradAngle, perpDir, ptColArray[0]));
            }
            // The trail terminal uses the end angle plus π so it faces back along the line. It is
            // tilted to the grade of the last 0.1 in the same way as the lead.
            if (BlockExists(dbDWG, barrier.TerminalTrail))
            {
              // second, trail end
              BlockReference brTrail = AddBlockReference(barrier.TerminalTrail, ptColArray[ptColArray.Count - 1], endAngle + System.Math.PI, barrier.Layer);
                XData.AddXDataToObject(brTrail, XData.XDataAppName, XData.XDataValue);
                brTrail.Layer = barrier.Layer;
                Point3d ptEnd1 = featureLine.GetPointAtDist(featureLine.Length2D - 0.1);
                Vector3d ptEndDir1 = ptColArray[ptColArray.Count - 1].GetVectorTo(ptEnd1);
                Vector3d perpDirEnd = ptEndDir1.GetPerpendicularVector();
                double gradAngleEnd = System.Math.Atan((ptColArray[ptColArray.Count - 1].Z - ptEnd1.Z) / 0.1);
                brTrail.TransformBy(Matrix3d.Rotation(gradAngleEnd, perpDirEnd, ptColArray[ptColArray.Count - 1]));
              }
            // delete featureLine - blocks remain
            featureLine.Erase();
            sweepObject.Erase();
            tr.Commit();
          }
        }
      }
      catch (System.Exception ex)
      {
        adocDWG.Editor.WriteMessage(string.Format("Barrier Creation failed: {0}\n", ex.Message));
      }

    }
    /// <summary>
    /// Samples a point every spacing units of plan length from 0, then adds the end point unless
    /// the length divides exactly. Length 11 with spacing 2.5 gives 0, 2.5, 5, 7.5, 10 and 11.
    /// Length 10 gives 0 through 10 with no extra point. Spacing must be positive for the loop to
    /// finish, which CreateBarrier checks before calling.
    /// </summary>
    private static Point3dCollection GetFeaturelinePoints(FeatureLine featureLine, double spacing)
        {
            double offsetStart = 0;
            Point3dCollection ptCol = new Point3dCollection();
            while (offsetStart <= featureLine.Length2D)
            {
                ptCol.Add(featureLine.GetPointAtDist(offsetStart));
                offsetStart += spacing;
            }
            if (featureLine.Length2D % spacing != 0)
            {
                ptCol.Add(featureLine.GetPointAtDist(featureLine.Length2D));
            }
            return ptCol;
        }
        
        // test for a block definition with the given name in the block table

    private static bool BlockExists(Database database, string blockName)
    {
      // The block table is only read, so the transaction ends without a commit.
      bool exists = false;
      using (Transaction t = database.TransactionManager.StartTransaction())
      {
        exists = ((BlockTable)t.GetObject(database.BlockTableId, OpenMode.ForRead)).Has(blockName);
      }
      return exists;
    }

    /// <summary>
    /// Places a post block at each spacing step from the start, turned to the tangent's angle.
    /// Unlike the sampled path points, no post is added at a leftover end distance.
    /// </summary>
    private static void AddBarrierPosts(Barrier barrier, FeatureLine featureLine)
    {
      double offsetStart = 0;
      
      
      while (offsetStart <= featureLine.Length2D)
      {
        Point3d ptOnAlign = featureLine.GetPointAtDist(offsetStart);
        Vector3d dirAlign = featureLine.GetFirstDerivative(ptOnAlign);
        double angle = Vector3d.XAxis.GetAngleTo(dirAlign, Vector3d.ZAxis);
        BlockReference brRef = AddBlockReference(barrier.Post, ptOnAlign, angle, barrier.Layer);
        XData.AddXDataToObject(brRef, XData.XDataAppName, XData.XDataValue);
        offsetStart += barrier.PostSpacing;
      }
    }

    /// <summary>
    /// Inserts the named block into model space in its own transaction and returns it. The name
    /// must be in the block table, since the indexer throws otherwise; terminals are checked with
    /// BlockExists before this is called.
    /// </summary>
    public static BlockReference AddBlockReference(string blockName, Point3d pt, double angleToRotate, string sLayerName)
    {
      Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
      using (Transaction trans = db.TransactionManager.StartTransaction())
      {
        BlockTable bt = db.BlockTableId.GetObject(OpenMode.ForRead) as BlockTable;
        BlockTableRecord blockTableRecord = bt[blockName].GetObject(OpenMode.ForRead) as BlockTableRecord;
        BlockTableRecord modelRecord = bt[BlockTableRecord.ModelSpace].GetObject(OpenMode.ForWrite) as BlockTableRecord;

        BlockReference blockReference = new BlockReference(pt, blockTableRecord.ObjectId);
        modelRecord.AppendEntity(blockReference);
        trans.AddNewlyCreatedDBObject(blockReference, true);
        blockReference.Rotation = angleToRotate;
        blockReference.Layer = sLayerName;
        trans.Commit();
        return blockReference;
      }
    }
  }
}
