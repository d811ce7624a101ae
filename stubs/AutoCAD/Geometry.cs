// Stand-in for Autodesk.AutoCAD.Geometry: plain 2D/3D points, vectors and matrices computed for real.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace Autodesk.AutoCAD.Geometry
{
    public static class Tolerance
    {
        public const double EqualPoint = 1e-10;
    }

    public struct Point2d
    {
        public double X { get; }
        public double Y { get; }
        public Point2d(double x, double y) { X = x; Y = y; }
        public static Point2d Origin => new Point2d(0, 0);
        public double GetDistanceTo(Point2d p) => Math.Sqrt((p.X - X) * (p.X - X) + (p.Y - Y) * (p.Y - Y));
        public Vector2d GetVectorTo(Point2d p) => new Vector2d(p.X - X, p.Y - Y);
        public bool IsEqualTo(Point2d p) => GetDistanceTo(p) <= Tolerance.EqualPoint;
        public Point3d Convert3d(double z = 0) => new Point3d(X, Y, z);
        public static Point2d operator +(Point2d p, Vector2d v) => new Point2d(p.X + v.X, p.Y + v.Y);
        public static Point2d operator -(Point2d p, Vector2d v) => new Point2d(p.X - v.X, p.Y - v.Y);
        public override string ToString() => string.Format(CultureInfo.InvariantCulture, "({0},{1})", X, Y);
    }

    public struct Vector2d
    {
        public double X { get; }
        public double Y { get; }
        public Vector2d(double x, double y) { X = x; Y = y; }
        public double Length => Math.Sqrt(X * X + Y * Y);
        /// <summary>Angle from the X axis, counterclockwise, in [0, 2π).</summary>
        public double Angle
        {
            get { var a = Math.Atan2(Y, X); return a < 0 ? a + 2 * Math.PI : a; }
        }
        public Vector2d GetNormal() => new Vector2d(X / Length, Y / Length);
        public static Vector2d operator *(Vector2d v, double k) => new Vector2d(v.X * k, v.Y * k);
    }

    public struct Point3d
    {
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public Point3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public static Point3d Origin => new Point3d(0, 0, 0);
        public double DistanceTo(Point3d p) => GetVectorTo(p).Length;
        public Vector3d GetVectorTo(Point3d p) => new Vector3d(p.X - X, p.Y - Y, p.Z - Z);
        public bool IsEqualTo(Point3d p) => DistanceTo(p) <= Tolerance.EqualPoint;
        public Point2d Convert2d() => new Point2d(X, Y);
        public Point3d TransformBy(Matrix3d m) => m.Apply(this);
        public static Point3d operator +(Point3d p, Vector3d v) => new Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z);
        public static Point3d operator -(Point3d p, Vector3d v) => new Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z);
        public override string ToString() => string.Format(CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z);
    }

    public struct Vector3d
    {
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public Vector3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public static Vector3d XAxis => new Vector3d(1, 0, 0);
        public static Vector3d YAxis => new Vector3d(0, 1, 0);
        public static Vector3d ZAxis => new Vector3d(0, 0, 1);
        public double Length => Math.Sqrt(X * X + Y * Y + Z * Z);
        public Vector3d GetNormal() => this / Length;
        public double DotProduct(Vector3d v) => X * v.X + Y * v.Y + Z * v.Z;
        public Vector3d CrossProduct(Vector3d v) => new Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X);
        /// <summary>Angle from this vector to v, counterclockwise about the reference axis, in [0, 2π).</summary>
        public double GetAngleTo(Vector3d v, Vector3d reference)
        {
            var angle = Math.Atan2(CrossProduct(v).DotProduct(reference.GetNormal()), DotProduct(v));
            return angle < 0 ? angle + 2 * Math.PI : angle;
        }
        /// <summary>A vector perpendicular to this one: the Z axis crossed with it, or the X axis for a vertical vector.</summary>
        public Vector3d GetPerpendicularVector()
        {
            var v = ZAxis.CrossProduct(this);
            return v.Length < 1e-12 ? XAxis : v.GetNormal();
        }
        public static Vector3d operator *(Vector3d v, double k) => new Vector3d(v.X * k, v.Y * k, v.Z * k);
        public static Vector3d operator /(Vector3d v, double k) => new Vector3d(v.X / k, v.Y / k, v.Z / k);
        public static Vector3d operator +(Vector3d a, Vector3d b) => new Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
    }

    /// <summary>An affine transform: a 3x3 rotation part and a translation.</summary>
    public struct Matrix3d
    {
        /// <summary>
        /// Holds no projective row, unlike AutoCAD's 4x4 Matrix3d, so Apply and ApplyVector act as
        /// if that row were 0 0 0 1 and no perspective can be stored.
        /// </summary>
        private readonly double[] m; // row-major 3x4

        private Matrix3d(double[] values) { m = values; }

        public static Matrix3d Identity => new Matrix3d(new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0 });

        public static Matrix3d Displacement(Vector3d v) => new Matrix3d(new double[] { 1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z });

        /// <summary>Rotation by angle (radians, right-handed) about the axis through center.</summary>
        public static Matrix3d Rotation(double angle, Vector3d axis, Point3d center)
        {
            var u = axis.GetNormal();
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            var r = new double[]
            {
                t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
                t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0,
                t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0
            };
            var rc = new Matrix3d(r).ApplyVector(new Vector3d(center.X, center.Y, center.Z));
            r[3] = center.X - rc.X; r[7] = center.Y - rc.Y; r[11] = center.Z - rc.Z;
            return new Matrix3d(r);
        }

        private double[] M => m ?? Identity.m;

        public Point3d Apply(Point3d p)
        {
            var a = M;
            return new Point3d(a[0] * p.X + a[1] * p.Y + a[2] * p.Z + a[3], a[4] * p.X + a[5] * p.Y + a[6] * p.Z + a[7], a[8] * p.X + a[9] * p.Y + a[10] * p.Z + a[11]);
        }

        public Vector3d ApplyVector(Vector3d v)
        {
            var a = M;
            return new Vector3d(a[0] * v.X + a[1] * v.Y + a[2] * v.Z, a[4] * v.X + a[5] * v.Y + a[6] * v.Z, a[8] * v.X + a[9] * v.Y + a[10] * v.Z);
        }

        public CoordinateSystem3d CoordinateSystem3d =>
            new CoordinateSystem3d(Apply(Point3d.Origin), ApplyVector(Vector3d.XAxis), ApplyVector(Vector3d.YAxis));
    }

    public struct CoordinateSystem3d
    {
        public Point3d Origin { get; }
        public Vector3d Xaxis { get; }
        public Vector3d Yaxis { get; }
        public Vector3d Zaxis { get; }
        public CoordinateSystem3d(Point3d origin, Vector3d xAxis, Vector3d yAxis)
        {
            Origin = origin; Xaxis = xAxis; Yaxis = yAxis; Zaxis = xAxis.CrossProduct(yAxis);
        }
    }

    public class LineSegment2d
    {
        public Point2d StartPoint { get; }
        public Point2d EndPoint { get; }
        public LineSegment2d(Point2d start, Point2d end) { StartPoint = start; EndPoint = end; }
        public Vector2d Direction => StartPoint.GetVectorTo(EndPoint).GetNormal();
        public double Length => StartPoint.GetDistanceTo(EndPoint);
    }

    public class CircularArc2d
    {
        public Point2d Center { get; }
        public double Radius { get; }
        public Point2d StartPoint { get; }
        public Point2d EndPoint { get; }
        public CircularArc2d(Point2d center, double radius, Point2d start, Point2d end)
        {
            Center = center; Radius = radius; StartPoint = start; EndPoint = end;
        }
    }

    public struct Extents3d
    {
        public Point3d MinPoint { get; }
        public Point3d MaxPoint { get; }
        public Extents3d(Point3d min, Point3d max) { MinPoint = min; MaxPoint = max; }
    }

    public class Point3dCollection : List<Point3d>
    {
    }
}

namespace Autodesk.AutoCAD.Geometry
{
    /// <summary>A straight or circular piece of a path from A to B; a bulge is the tangent of a quarter of the arc's angle, positive counterclockwise.</summary>
    internal struct BulgeSegment
    {
        public Point2d A, B;
        public double Bulge;

        public BulgeSegment(Point2d a, Point2d b, double bulge) { A = a; B = b; Bulge = bulge; }

        public bool IsArc => Bulge != 0;
        public double Chord => A.GetDistanceTo(B);
        public double Angle => 4 * Math.Atan(Math.Abs(Bulge));
        public double Radius => Chord / (2 * Math.Sin(Angle / 2));
        public double Length => IsArc ? Radius * Angle : Chord;

        /// <summary>The arc's centre: on the chord's perpendicular, to the left for a counterclockwise arc.</summary>
        public Point2d Center
        {
            get
            {
                var left = new Vector2d(-(B.Y - A.Y) / Chord, (B.X - A.X) / Chord);
                return new Point2d((A.X + B.X) / 2, (A.Y + B.Y) / 2) + left * (Math.Sign(Bulge) * Radius * Math.Cos(Angle / 2));
            }
        }

        /// <summary>Area between the chord and the arc, signed as the bulge.</summary>
        public double SegmentArea => IsArc ? Math.Sign(Bulge) * Radius * Radius / 2 * (Angle - Math.Sin(Angle)) : 0;

        /// <summary>The piece of a chain that a distance along it falls on (the last one past the chain's end), and the distance along that piece.</summary>
        public static int Find(IList<BulgeSegment> pieces, double distance, out double along)
        {
            for (int i = 0; i < pieces.Count; i++)
            {
                if (distance <= pieces[i].Length + 1e-9 || i == pieces.Count - 1)
                {
                    along = Math.Min(distance, pieces[i].Length);
                    return i;
                }
                distance -= pieces[i].Length;
            }
            throw new InvalidOperationException("The path has no pieces.");
        }

        /// <summary>The point at a distance along the piece and the direction of travel there (radians from the X axis).</summary>
        public Point2d PointAt(double distance, out double direction)
        {
            if (!IsArc)
            {
                direction = A.GetVectorTo(B).Angle;
                return A + A.GetVectorTo(B).GetNormal() * distance;
            }
            var c = Center;
            double sign = Math.Sign(Bulge), start = c.GetVectorTo(A).Angle, at = start + sign * distance / Radius;
            direction = at + sign * Math.PI / 2;
            return new Point2d(c.X + Radius * Math.Cos(at), c.Y + Radius * Math.Sin(at));
        }
    }
}
