// Stand-in for AutoCAD's circles, 3D polylines, block references and swept solids: computed from their data.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public class Circle : Curve
    {
        public Point3d Center { get; set; }
        public double Radius { get; set; }
        internal override IEnumerable<Point3d> BoundingPoints => new[] { Center - new Vector3d(Radius, Radius, 0), Center + new Vector3d(Radius, Radius, 0) };
        /// <summary>
        /// Only the centre moves, unlike AutoCAD, whose circle is also scaled and reoriented by the
        /// matrix.
        /// </summary>
        public override void TransformBy(Matrix3d m) => Center = m.Apply(Center);

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            Center = r.Point("center", Center);
            Radius = r.Number("radius", Radius);
        }
    }

    public class PolylineVertex3d : Entity
    {
        public Point3d Position { get; set; }
        public PolylineVertex3d() { }
        public PolylineVertex3d(Point3d position) { Position = position; }
    }

    public class Polyline3d : Curve
    {
        private List<Point3d> vertices = new List<Point3d>();
        internal IList<Point3d> Vertices => vertices;

        public ObjectId AppendVertex(PolylineVertex3d vertex)
        {
            // Only the position is kept and the vertex joins no database, so the id it already had
            // is returned, unlike AutoCAD's appended vertex.
            vertices.Add(vertex.Position);
            return vertex.ObjectId;
        }

        internal override IEnumerable<Point3d> BoundingPoints => vertices;
        public override void TransformBy(Matrix3d m) => vertices = vertices.Select(m.Apply).ToList();

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            vertices = r.List("vertices", vertices.ToArray(), DrawingRecord.FormatPoint, p => DrawingRecord.ParsePoint(string.Join(",", p))).ToList();
        }
    }

    public enum SweepOptionsAlignOption { NoAlignment = 0, AlignSweepEntityToPath = 1, TranslateSweepEntityToPath = 2, TranslatePathToSweepEntity = 3 }

    public class SweepOptions
    {
        public SweepOptionsAlignOption Align { get; internal set; }
        public Point3d BasePoint { get; internal set; }
    }

    public class SweepOptionsBuilder
    {
        public SweepOptionsAlignOption Align { get; set; }
        public Point3d BasePoint { get; set; }
        public SweepOptions ToSweepOptions() => new SweepOptions { Align = Align, BasePoint = BasePoint };
    }

    public partial class Solid3d
    {
        /// <summary>Sweeps a closed profile (a circle or closed polyline) along a path; the profile's base point follows the path.</summary>
        public void CreateSweptSolid(Entity sweepEntity, Entity pathEntity, SweepOptions options)
        {
            // Only these profile and path types are accepted and options is never read, unlike
            // AutoCAD, which sweeps other curves and applies the alignment and base point.
            switch (sweepEntity)
            {
                case Circle c: profileArea = Math.PI * c.Radius * c.Radius; profilePerimeter = 2 * Math.PI * c.Radius; break;
                case Polyline p when p.Closed: profileArea = p.Area; profilePerimeter = p.Length; break;
                default: throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidProfile");
            }
            switch (pathEntity)
            {
                case Polyline3d p: path = p.Vertices.ToArray(); break;
                case Line l: path = new[] { l.StartPoint, l.EndPoint }; break;
                default: throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidPath");
            }
        }
    }

    /// <summary>An insertion of a block; its name is the block's.</summary>
    public class BlockReference : Entity
    {
        public ObjectId BlockTableRecord { get; private set; }
        public Point3d Position { get; set; }
        public double Rotation { get; set; }

        public BlockReference() { }
        public BlockReference(Point3d position, ObjectId blockTableRecord) { Position = position; BlockTableRecord = blockTableRecord; }

        public string Name => ((BlockTableRecord)BlockTableRecord.GetObject(OpenMode.ForRead)).Name;

        internal override IEnumerable<Point3d> BoundingPoints => new[] { Position };

        public override void TransformBy(Matrix3d m)
        {
            Position = m.Apply(Position);
            var x = m.ApplyVector(new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0));
            Rotation = new Vector2d(x.X, x.Y).Angle;
        }

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            var name = r.Text("block", r.Reading ? null : Name);
            if (r.Reading) BlockTableRecord = ((BlockTable)r.Database.BlockTableId.GetObject(OpenMode.ForRead))[name];
            Position = r.Point("at", Position);
            Rotation = r.Number("rotation", Rotation);
        }
    }
}
