/*
 * Builds barrier solids in model space by sweeping a cross-section along a 3D polyline.
 * CreateSweptObject adds the profile inside the caller's transaction: a circle for wire rope, or a
 * closed polyline for a left or right rail. CreateSweptObjectPath adds the path from a point
 * collection, and both methods keep the new entities in properties. CreateSweptSolids reads those
 * properties and calls SweepAlongPath, which starts a transaction of its own, creates the solid in
 * model space and commits it. Erase removes whichever stored profile and path entities exist.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Civil.ApplicationServices;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Consulting.Civil3D.Barriers.Data
{
    public class SweptObject
    {
        /// <summary>
        /// Each of these properties stays null until the matching Create method has run. A single
        /// CreateSweptObject call sets at most one of the three profile properties.
        /// </summary>
        public Circle SweepObjectCircle { get; set; }
        public Polyline SweepObjectPolyLHS { get; set; }
        public Polyline SweepObjectPolyRHS { get; set; }
        public Polyline3d SweepObjectPoly3DPath { get; set; }
        public double FirstPointRotation { get; set; }

        public SweptObject() 
        {}

        /// <summary>
        /// The profile is drawn in the world XY plane around the origin. SweepAlongPath later uses
        /// (0,0,0) as the sweep base point, so the profile's position relative to the origin sets
        /// its position relative to the path. Barrier types other than the three handled here add
        /// nothing.
        /// </summary>
        public void CreateSweptObject(Transaction acTrans, Barrier barrier)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;
            BlockTable acBlkTbl = (BlockTable)acTrans.GetObject(db.BlockTableId, OpenMode.ForRead);
            BlockTableRecord acBlkTblRec = (BlockTableRecord)acTrans.GetObject(acBlkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite);

            if (barrier.Type == BarrierType.WireRope)
            {
                this.SweepObjectCircle = new Circle();
                this.SweepObjectCircle.Center = new Point3d(0, 0, 0);
                // Dimensions are written as thousandths, so 8.5 / 1000 gives a radius of 0.0085
                // drawing units. The circle is centred on the origin, so the wire is swept centred
                // on the path.
                this.SweepObjectCircle.Radius = 8.5 / 1000;
                this.SweepObjectCircle.Layer = barrier.Layer;

                acBlkTblRec.AppendEntity(SweepObjectCircle);
                acTrans.AddNewlyCreatedDBObject(SweepObjectCircle, true);
            }
            else if (barrier.Type == BarrierType.RailLeft)
            {
                this.SweepObjectPolyLHS = new Polyline();

                // The 24 vertices, indices 0 to 23, are added in order around the outline. The
                // outline spans x from -5.0/1000 to 81.0/1000 and y from 368.9/1000 to 691.1/1000,
                // so as drawn it lies wholly above the origin.
                SweepObjectPolyLHS.AddVertexAt(0, new Point2d(81.0/ 1000, 368.9 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(1, new Point2d(52.2 / 1000, 374.0 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(2, new Point2d(5.5 / 1000, 412.7 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(3, new Point2d(-5.0 / 1000, 435.0 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(4, new Point2d(7.6 / 1000, 458.9 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(5, new Point2d(76.0 / 1000, 506.0 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(6, new Point2d(76.0 / 1000, 554.0 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(7, new Point2d(7.6 / 1000, 601.1 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(8, new Point2d(-5.0 / 1000, 625.0 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(9, new Point2d(5.5 / 1000, 647.3 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(10, new Point2d(52.2 / 1000, 686.0 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(11, new Point2d(81.0 / 1000, 691.1 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(12, new Point2d(81.0 / 1000, 686.0 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(13, new Point2d(54.4 / 1000, 681.3 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(14, new Point2d(9.6 / 1000, 644.2 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(15, new Point2d(0.6 / 1000, 625.1 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(16, new Point2d(11.4 / 1000, 604.5 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(17, new Point2d(81.0 / 1000, 556.6 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(18, new Point2d(81.0 / 1000, 503.4 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(19, new Point2d(11.4 / 1000, 455.5 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(20, new Point2d(0.6 / 1000, 434.9 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(21, new Point2d(9.6 / 1000, 415.8 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(22, new Point2d(54.4 / 1000, 378.7 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.AddVertexAt(23, new Point2d(81.0 / 1000, 374.0 / 1000), 0, 0, 0);
                SweepObjectPolyLHS.Layer = barrier.Layer;

                // Rotate to LHS if required
                var ucs = ed.CurrentUserCoordinateSystem;
                CoordinateSystem3d coordinateSystem = ucs.CoordinateSystem3d;
                // When FlipProfile is false, the outline is turned 180 degrees about the current
                // UCS Z axis through the world origin. Taking a UCS whose Z axis is world Z as an
                // example, (0.081, 0.3689) becomes (-0.081, -0.3689), so the outline moves below
                // and to the other side of the origin. When FlipProfile is true, the outline is
                // left as drawn.
                if (barrier.FlipProfile == false)
                {
                    SweepObjectPolyLHS.TransformBy(Matrix3d.Rotation(System.Math.PI, coordinateSystem.Zaxis, new Point3d(0, 0, 0)));
                }

                // Closing is set after all vertices are added and after the rotation, and it joins
                // vertex 23 back to vertex 0.
                SweepObjectPolyLHS.Closed = true;
                acBlkTblRec.AppendEntity(SweepObjectPolyLHS);
                acTrans.AddNewlyCreatedDBObject(SweepObjectPolyLHS, true);
            }
            else if (barrier.Type == BarrierType.RailRight)
            {
                // The right-hand outline mirrors the left-hand one across the Y axis. Every x
                // value has the opposite sign and every y value is unchanged, so (81.0, 368.9)
                // becomes (-81.0, 368.9) and (-5.0, 435.0) becomes (5.0, 435.0).
                this.SweepObjectPolyRHS = new Polyline();

                SweepObjectPolyRHS.AddVertexAt(0, new Point2d(-81.0 / 1000, 368.9 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(1, new Point2d(-52.2 / 1000, 374.0 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(2, new Point2d(-5.5 / 1000, 412.7 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(3, new Point2d(5.0 / 1000, 435.0 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(4, new Point2d(-7.6 / 1000, 458.9 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(5, new Point2d(-76.0 / 1000, 506.0 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(6, new Point2d(-76.0 / 1000, 554.0 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(7, new Point2d(-7.6 / 1000, 601.1 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(8, new Point2d(5.0 / 1000, 625.0 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(9, new Point2d(-5.5 / 1000, 647.3 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(10, new Point2d(-52.2 / 1000, 686.0 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(11, new Point2d(-81.0 / 1000, 691.1 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(12, new Point2d(-81.0 / 1000, 686.0 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(13, new Point2d(-54.4 / 1000, 681.3 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(14, new Point2d(-9.6 / 1000, 644.2 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(15, new Point2d(-0.6 / 1000, 625.1 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(16, new Point2d(-11.4 / 1000, 604.5 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(17, new Point2d(-81.0 / 1000, 556.6 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(18, new Point2d(-81.0 / 1000, 503.4 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(19, new Point2d(-11.4 / 1000, 455.5 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(20, new Point2d(-0.6 / 1000, 434.9 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(21, new Point2d(-9.6 / 1000, 415.8 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(22, new Point2d(-54.4 / 1000, 378.7 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.AddVertexAt(23, new Point2d(-81.0 / 1000, 374.0 / 1000), 0, 0, 0);
                SweepObjectPolyRHS.Layer = barrier.Layer;

                var ucs = ed.CurrentUserCoordinateSystem;
                CoordinateSystem3d coordinateSystem = ucs.CoordinateSystem3d;
                // The same FlipProfile rule as the left rail applies: false turns the mirrored
                // outline 180 degrees about the UCS Z axis through the origin.
                if (barrier.FlipProfile == false)
                {
                    SweepObjectPolyRHS.TransformBy(Matrix3d.Rotation(System.Math.PI, coordinateSystem.Zaxis, new Point3d(0, 0, 0)));
                }

                SweepObjectPolyRHS.Closed = true;
                acBlkTblRec.AppendEntity(SweepObjectPolyRHS);
                acTrans.AddNewlyCreatedDBObject(SweepObjectPolyRHS, true);
            }
        }

        /// <summary>
        /// The polyline is appended to model space and registered with the transaction before any
        /// vertex is added, because Polyline3d.AppendVertex works on a polyline that is already in
        /// the database. Points are used in the order the collection yields them, and an empty
        /// collection leaves a polyline with no vertices.
        /// </summary>
        public void CreateSweptObjectPath(Transaction acTrans, Point3dCollection ptCollection)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;
            Polyline3d acPoly3D = new Polyline3d();

            BlockTable acBlkTbl = (BlockTable)acTrans.GetObject(db.BlockTableId, OpenMode.ForRead);
            BlockTableRecord acBlkTblRec = (BlockTableRecord)acTrans.GetObject(acBlkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite);

            acBlkTblRec.AppendEntity(acPoly3D);
            acTrans.AddNewlyCreatedDBObject(acPoly3D, true);

            foreach (Point3d pt in ptCollection)
            {
                // Each vertex is appended to the polyline first and only then registered with the
                // transaction as a new object.
                using (PolylineVertex3d acVertex = new PolylineVertex3d(pt))
                {
                    acPoly3D.AppendVertex(acVertex);
                    acTrans.AddNewlyCreatedDBObject(acVertex, true);
                }
            }

            // Keeping the path here is what lets CreateSweptSolids pass its ObjectId to
            // SweepAlongPath and lets Erase remove it later.
            SweepObjectPoly3DPath = acPoly3D;
        }

        /// <summary>
        /// Reads the ObjectIds of the stored profile and path, so CreateSweptObject and
        /// CreateSweptObjectPath must already have run for the same barrier type. The resulting
        /// solids are given the barrier layer and XData; a failed sweep, which SweepAlongPath reports,
        /// adds none.
        /// </summary>
        public void CreateSweptSolids(Transaction acTrans, Barrier barrier)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;
            // Model space is opened for write here for the wire copies. The rail branches do not
            // append anything themselves, because SweepAlongPath has already added their solid.
            BlockTable acBlkTbl = (BlockTable)acTrans.GetObject(db.BlockTableId, OpenMode.ForRead);
            BlockTableRecord acBlkTblRec = (BlockTableRecord)acTrans.GetObject(acBlkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite);

            if (barrier.Type == BarrierType.WireRope)
            {
                // One rope solid is swept along the path. Four copies of it are made and raised,
                // and the swept original is then erased, so only the copies remain in the drawing.
                Solid3d acSolid = SweepAlongPath(SweepObjectCircle.ObjectId, SweepObjectPoly3DPath.ObjectId);
                // A failed sweep has been reported by SweepAlongPath; there is no wire to copy.
                if (acSolid == null) return;
                // Because the displacement starts from the origin, GetVectorTo returns the target
                // point itself as a vector. Each copy is therefore lifted by exactly the Z value
                // given.
                Point3d ptDisplace = new Point3d(0, 0, 0);

                // First wire
                Entity firstWire = acSolid.Clone() as Entity;
                // The vector is (0,0,0.48), so the first copy rises 0.48 units along world Z. The
                // other three copies follow at 0.56, 0.64 and 0.72, each 0.08 above the one
                // before.
                Vector3d vecPoint = ptDisplace.GetVectorTo(new Point3d(0,0,0.48));
                firstWire.TransformBy(Matrix3d.Displacement(vecPoint));

                // Second wire
                Entity secondWire = acSolid.Clone() as Entity;
                vecPoint = ptDisplace.GetVectorTo(new Point3d(0, 0, 0.56));
                secondWire.TransformBy(Matrix3d.Displacement(vecPoint));

                // Third wire
                Entity thirdWire = acSolid.Clone() as Entity;
                vecPoint = ptDisplace.GetVectorTo(new Point3d(0, 0, 0.64));
                thirdWire.TransformBy(Matrix3d.Displacement(vecPoint));

                // Fourth wire
                Entity fourthWire = acSolid.Clone() as Entity;
                vecPoint = ptDisplace.GetVectorTo(new Point3d(0, 0, 0.72));
                fourthWire.TransformBy(Matrix3d.Displacement(vecPoint));
                
                // Clone returns copies that are not in the database yet. Each copy is appended and
                // registered here, and its layer and XData are set only afterwards.
                acBlkTblRec.AppendEntity(firstWire);
                acTrans.AddNewlyCreatedDBObject(firstWire, true);
                
                acBlkTblRec.AppendEntity(secondWire);
                acTrans.AddNewlyCreatedDBObject(secondWire, true);

                acBlkTblRec.AppendEntity(thirdWire);
                acTrans.AddNewlyCreatedDBObject(thirdWire, true);

                acBlkTblRec.AppendEntity(fourthWire);
                acTrans.AddNewlyCreatedDBObject(fourthWire, true);

                firstWire.Layer = barrier.Layer;
                secondWire.Layer = barrier.Layer;
                thirdWire.Layer = barrier.Layer;
                fourthWire.Layer = barrier.Layer;

                // Each wire gets the same application name and value that the rail branches put on
                // their solid.
                XData.AddXDataToObject(firstWire, XData.XDataAppName, XData.XDataValue);
                XData.AddXDataToObject(secondWire, XData.XDataAppName, XData.XDataValue);
                XData.AddXDataToObject(thirdWire, XData.XDataAppName, XData.XDataValue);
                // After tagging, the original swept solid is erased; it was never given the
                // barrier layer or XData.
                XData.AddXDataToObject(fourthWire, XData.XDataAppName, XData.XDataValue);

                // delete the wire swept object
                acSolid.Erase();
                
            }
            else if (barrier.Type == BarrierType.RailLeft)
            {
                // Unlike the wire branch, the swept solid itself is kept, tagged and put on the
                // barrier layer, and no copies are made.
                Solid3d acSolid = SweepAlongPath(SweepObjectPolyLHS.ObjectId, SweepObjectPoly3DPath.ObjectId);
                if (acSolid == null) return;
                XData.AddXDataToObject(acSolid, XData.XDataAppName, XData.XDataValue);
                acSolid.Layer = barrier.Layer;
            }
            else if (barrier.Type == BarrierType.RailRight)
            {
                // This branch does the same as the left rail, but sweeps the mirrored right-hand
                // outline.
                Solid3d acSolid = SweepAlongPath(SweepObjectPolyRHS.ObjectId, SweepObjectPoly3DPath.ObjectId);
                if (acSolid == null) return;
                XData.AddXDataToObject(acSolid, XData.XDataAppName, XData.XDataValue);
                acSolid.Layer = barrier.Layer;

            }
        }

        /// <summary>
        /// The null checks let Erase run whichever barrier type was built. The properties are not
        /// cleared, so afterwards they still refer to the erased entities.
        /// </summary>
        internal void Erase()
        {
            if (SweepObjectCircle != null)
            {
                this.SweepObjectCircle.Erase();
            }
            if (SweepObjectPolyLHS != null)
            {
                this.SweepObjectPolyLHS.Erase();
            }
            if (SweepObjectPolyRHS != null)
            {
                this.SweepObjectPolyRHS.Erase();
            }
            if (SweepObjectPoly3DPath != null)
            {
                this.SweepObjectPoly3DPath.Erase();
            }
        }

        /// <summary>
        /// Works by ObjectId inside its own transaction started from the database's transaction
        /// manager. Both the shape and the path must therefore already be in the database, which
        /// the Create methods ensure by adding them first.
        /// </summary>
        public Solid3d SweepAlongPath(ObjectId objShape, ObjectId objPath)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {

                try
                {
                    // Open the shape and the sweeping path
                    Entity shapeObj = tr.GetObject(objShape, OpenMode.ForRead) as Entity;
                    // The path has to open as a Curve, which a Polyline3d does. The shape may be
                    // any Entity, such as the circle or a closed polyline.
                    Curve pathObj = tr.GetObject(objPath, OpenMode.ForRead) as Curve;


                    // This check catches an id that opens as an object of another type. In that
                    // case null is returned and the transaction is never committed.
                    if (shapeObj == null || pathObj == null)
                    {
                        ed.WriteMessage("\nProblem opening the selected entities.");
                        return null;
                    }

                    // Build an instance of the SweepOptions class
                    var builder = new SweepOptionsBuilder();

                    // Pour chaque point du chemin, on oriente l'extrusion dans cette sens
                    builder.Align = SweepOptionsAlignOption.AlignSweepEntityToPath;

                    // AlignSweepEntityToPath turns the profile to follow the path. A base point at
                    // the origin makes the profile's (0,0,0) the point that travels along the
                    // path.
                    builder.BasePoint = new Point3d(0, 0, 0);

                    // Constructs a new solid from the sweep info
                    var solid = new Solid3d();

                    // A shape or path that cannot be swept raises an exception here, and the catch
                    // below handles it.
                    solid.CreateSweptSolid(shapeObj, pathObj, builder.ToSweepOptions());

                    // Add the new object to the block table record and the transaction
                    BlockTable blockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                    BlockTableRecord blockTableRec = tr.GetObject(blockTable[BlockTableRecord.ModelSpace], OpenMode.ForWrite) as BlockTableRecord;

                    blockTableRec.AppendEntity(solid);
                    tr.AddNewlyCreatedDBObject(solid, true);

                    // The commit comes before the return, so the new solid stays in the drawing
                    // when the using block disposes the transaction.
                    tr.Commit();

                    return solid;
                }
                catch (System.Exception ex)
                {
                    // Any exception lands here, including one raised by CreateSweptSolid. The
                    // message is written, the transaction ends uncommitted when the using block
                    // closes, and the method then returns null.
                    ed.WriteMessage("Error. " + ex.Message);
                }
            }

            return null;
        }


    }
}
