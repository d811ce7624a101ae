// Stand-in for the AutoCAD entities that the project draws or reads; geometry computed from their data.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>
    /// Entities keep their data in plain fields, take GeometricExtents as the box of BoundingPoints
    /// and exchange their fields with DrawingRecord.
    /// </summary>
    public abstract class Entity : DBObject
    {
        public string Layer { get; set; } = "0";
        public Color Color { get; set; } = Color.FromColorIndex(ColorMethod.ByLayer, 256);
        public string Material { get; set; } = "ByLayer";

        /// <summary>The points that bound the entity; the extents are their box.</summary>
        internal virtual IEnumerable<Point3d> BoundingPoints => Enumerable.Empty<Point3d>();

        public Extents3d GeometricExtents
        {
            get
            {
                var points = BoundingPoints.ToList();
                if (points.Count == 0) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidExtents");
                return new Extents3d(new Point3d(points.Min(p => p.X), points.Min(p => p.Y), points.Min(p => p.Z)),
                                     new Point3d(points.Max(p => p.X), points.Max(p => p.Y), points.Max(p => p.Z)));
            }
        }

        /// <summary>
        /// An entity type without an override, such as Viewport, ignores the transform here;
        /// AutoCAD transforms every entity.
        /// </summary>
        public virtual void TransformBy(Matrix3d transform) { }

        internal override void Exchange(DrawingRecord r)
        {
            Layer = r.Text("layer", Layer);
            if (r.Reading ? r.Has("material") : Material != "ByLayer") Material = r.Text("material", Material);
            base.Exchange(r);
        }
    }

    public abstract class Curve : Entity
    {
    }

    public class Line : Curve
    {
        public Point3d StartPoint { get; set; }
        public Point3d EndPoint { get; set; }
        public Line() { }
        public Line(Point3d start, Point3d end) { StartPoint = start; EndPoint = end; }
        public double Length => StartPoint.DistanceTo(EndPoint);
        internal override IEnumerable<Point3d> BoundingPoints => new[] { StartPoint, EndPoint };
        public override void TransformBy(Matrix3d m) { StartPoint = m.Apply(StartPoint); EndPoint = m.Apply(EndPoint); }

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            StartPoint = r.Point("from", StartPoint);
            EndPoint = r.Point("to", EndPoint);
        }
    }

    public struct Solid3dMassProperties
    {
        public double Volume { get; internal set; }
    }

    /// <summary>A solid made by sweeping a closed profile (its area and perimeter) along a path of points.</summary>
    public partial class Solid3d : Entity
    {
        internal double profileArea, profilePerimeter;
        internal Point3d[] path = new Point3d[0];

        private double PathLength => path.Zip(path.Skip(1), (a, b) => a.DistanceTo(b)).Sum();

        public Solid3dMassProperties MassProperties => new Solid3dMassProperties { Volume = profileArea * PathLength };

        /// <summary>Surface area: the swept sides and the two end faces.</summary>
        public double Area => profilePerimeter * PathLength + 2 * profileArea;

        /// <summary>
        /// Only the path points bound the solid here, so the profile's thickness is missing from
        /// the extents AutoCAD would give.
        /// </summary>
        internal override IEnumerable<Point3d> BoundingPoints => path;

        public override void TransformBy(Matrix3d m) => path = path.Select(m.Apply).ToArray();

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            profileArea = r.Number("profilearea", profileArea);
            profilePerimeter = r.Number("perimeter", profilePerimeter);
            path = r.List("path", path, DrawingRecord.FormatPoint, p => DrawingRecord.ParsePoint(string.Join(",", p)));
        }
    }
}
