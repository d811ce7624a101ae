// Stand-in for AutoCAD's polylines, texts, points, viewports and tables: computed from their data.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>
    /// Polylines, texts, points, viewports and tables keep their data in plain fields. Lengths,
    /// areas, arc segments and extents are computed from those fields. Exchange copies the fields
    /// to or from a DrawingRecord, with a table's cells packed into one text.
    /// </summary>
    public enum SegmentType { Line = 0, Arc = 1, Coincident = 2, Point = 3, Empty = 4 }

    /// <summary>A lightweight polyline: vertices with bulges; a bulge is the tangent of a quarter of the arc's angle, positive counterclockwise.</summary>
    public class Polyline : Curve
    {
        private List<Point2d> points = new List<Point2d>();
        private List<double> bulges = new List<double>();

        public bool Closed { get; set; }
        public double Elevation { get; set; }
        public int NumberOfVertices => points.Count;

        /// <summary>
        /// startWidth and endWidth are ignored here; AutoCAD stores them as the segment widths.
        /// </summary>
        public void AddVertexAt(int index, Point2d point, double bulge, double startWidth, double endWidth)
        {
            points.Insert(index, point);
            bulges.Insert(index, bulge);
        }

        public void RemoveVertexAt(int index)
        {
            points.RemoveAt(index);
            bulges.RemoveAt(index);
        }

        public Point2d GetPoint2dAt(int index) => points[index];
        public Point3d GetPoint3dAt(int index) => new Point3d(points[index].X, points[index].Y, Elevation);
        public double GetBulgeAt(int index) => bulges[index];

        private int SegmentCount => Closed ? points.Count : Math.Max(points.Count - 1, 0);

        public SegmentType GetSegmentType(int index)
        {
            if (index < 0 || index >= SegmentCount) return SegmentType.Empty;
            var start = points[index];
            var end = points[(index + 1) % points.Count];
            if (start.IsEqualTo(end)) return SegmentType.Coincident;
            return bulges[index] == 0 ? SegmentType.Line : SegmentType.Arc;
        }

        private BulgeSegment Segment(int index) => new BulgeSegment(points[index], points[(index + 1) % points.Count], bulges[index]);

        public CircularArc2d GetArcSegment2dAt(int index)
        {
            if (GetSegmentType(index) != SegmentType.Arc) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidInput");
            var segment = Segment(index);
            return new CircularArc2d(segment.Center, segment.Radius, segment.A, segment.B);
        }

        public double Length => Enumerable.Range(0, SegmentCount).Where(i => GetSegmentType(i) != SegmentType.Coincident).Sum(i => Segment(i).Length);

        /// <summary>The enclosed area: the polygon of the vertices plus or minus each arc's circular segment.</summary>
        public double Area =>
            Math.Abs(Enumerable.Range(0, points.Count).Sum(i =>
            {
                var segment = Segment(i);
                return (segment.A.X * segment.B.Y - segment.B.X * segment.A.Y) / 2 + (GetSegmentType(i) == SegmentType.Arc ? segment.SegmentArea : 0);
            }));

        internal override IEnumerable<Point3d> BoundingPoints => points.Select(p => new Point3d(p.X, p.Y, Elevation));

        public override void TransformBy(Matrix3d m)
        {
            // The Z of each transformed point is dropped and Elevation is kept, so a move along Z
            // leaves the polyline where it was, unlike in AutoCAD.
            points = points.Select(p => m.Apply(new Point3d(p.X, p.Y, Elevation)).Convert2d()).ToList();
            // A mirroring transform turns arcs the other way.
            var normal = m.ApplyVector(Vector3d.ZAxis);
            if (normal.Z < 0) bulges = bulges.Select(b => -b).ToList();
        }

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            Closed = r.Flag("closed", Closed);
            Elevation = r.Number("elevation", Elevation);
            var vertices = r.BulgeVertices("vertices", points, bulges);
            points = vertices.Select(v => v.Point).ToList();
            bulges = vertices.Select(v => v.Bulge).ToList();
        }
    }

    public class DBText : Entity
    {
        public string TextString { get; set; } = "";
        public Point3d Position { get; set; }
        public double Height { get; set; }
        public double Rotation { get; set; }
        /// <summary>
        /// Only the insertion point bounds the text here, while AutoCAD's extents cover the whole
        /// text.
        /// </summary>
        internal override IEnumerable<Point3d> BoundingPoints => new[] { Position };
        /// <summary>
        /// Only the position moves here; AutoCAD also scales Height and turns Rotation with the
        /// transform.
        /// </summary>
        public override void TransformBy(Matrix3d m) => Position = m.Apply(Position);

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            Position = r.Point("at", Position);
            Height = r.Number("height", Height);
            Rotation = r.Number("rotation", Rotation);
            TextString = r.Text("text", TextString);
        }
    }

    public class DBPoint : Entity
    {
        public Point3d Position { get; set; }
        public DBPoint() { }
        public DBPoint(Point3d position) { Position = position; }
        internal override IEnumerable<Point3d> BoundingPoints => new[] { Position };
        public override void TransformBy(Matrix3d m) => Position = m.Apply(Position);
        internal override void Exchange(DrawingRecord r) { base.Exchange(r); Position = r.Point("at", Position); }
    }

    /// <summary>A paper-space viewport: a rectangle of paper around its centre.</summary>
    public class Viewport : Entity
    {
        public Point3d CenterPoint { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
        /// <summary>The centre and height of the model-space window that the viewport shows.</summary>
        public Point2d ViewCenter { get; set; }
        public double ViewHeight { get; set; }

        internal override IEnumerable<Point3d> BoundingPoints => new[]
        {
            new Point3d(CenterPoint.X - Width / 2, CenterPoint.Y - Height / 2, 0),
            new Point3d(CenterPoint.X + Width / 2, CenterPoint.Y + Height / 2, 0)
        };

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            CenterPoint = r.Point("center", CenterPoint);
            Width = r.Number("width", Width);
            Height = r.Number("height", Height);
            var viewCenter = r.Point("viewcenter", new Point3d(ViewCenter.X, ViewCenter.Y, 0));
            ViewCenter = new Point2d(viewCenter.X, viewCenter.Y);
            ViewHeight = r.Number("viewheight", ViewHeight);
        }
    }

    public enum CellAlignment { TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9 }

    public class Cell
    {
        public string TextString { get; set; } = "";
        public double? TextHeight { get; set; }
        public CellAlignment? Alignment { get; set; }
    }

    public class Row { public double Height { get; set; } }
    public class Column { public double Width { get; set; } }

    public class RowsCollection : List<Row> { }
    public class ColumnsCollection : List<Column> { }

    public class CellRange
    {
        public int TopRow { get; }
        public int LeftColumn { get; }
        public int BottomRow { get; }
        public int RightColumn { get; }
        private CellRange(int top, int left, int bottom, int right) { TopRow = top; LeftColumn = left; BottomRow = bottom; RightColumn = right; }
        public static CellRange Create(Table table, int topRow, int leftColumn, int bottomRow, int rightColumn) =>
            new CellRange(topRow, leftColumn, bottomRow, rightColumn);
        public override string ToString() => TopRow + "," + LeftColumn + "," + BottomRow + "," + RightColumn;
    }

    public class CellCollection
    {
        private readonly Table table;
        internal CellCollection(Table table) { this.table = table; }
        public Cell this[int row, int column] => table.CellGrid[row, column];
    }

    /// <summary>A table of text cells; merged ranges are kept as ranges.</summary>
    public class Table : Entity
    {
        internal Cell[,] CellGrid = new Cell[0, 0];
        private List<CellRange> merged = new List<CellRange>();

        public Table() { Cells = new CellCollection(this); }

        public Point3d Position { get; set; }
        public RowsCollection Rows { get; private set; } = new RowsCollection();
        public ColumnsCollection Columns { get; private set; } = new ColumnsCollection();
        public CellCollection Cells { get; private set; }

        public void SetSize(int rows, int columns)
        {
            CellGrid = new Cell[rows, columns];
            for (int r = 0; r < rows; r++)
                for (int c = 0; c < columns; c++) CellGrid[r, c] = new Cell();
            Rows = new RowsCollection();
            Rows.AddRange(Enumerable.Range(0, rows).Select(_ => new Row { Height = 1 }));
            Columns = new ColumnsCollection();
            Columns.AddRange(Enumerable.Range(0, columns).Select(_ => new Column { Width = 1 }));
        }

        public void SetRowHeight(double height) => Rows.ForEach(r => r.Height = height);

        public void MergeCells(CellRange range) => merged.Add(range);

        /// <summary>
        /// GenerateLayout does nothing in this stub; AutoCAD recomputes the table's layout.
        /// </summary>
        public void GenerateLayout() { }

        public override DBObject Clone()
        {
            var copy = (Table)base.Clone();
            copy.Cells = new CellCollection(copy);
            return copy;
        }

        internal override IEnumerable<Point3d> BoundingPoints => new[]
        {
            Position, new Point3d(Position.X + Columns.Sum(c => c.Width), Position.Y - Rows.Sum(r => r.Height), Position.Z)
        };

        /// <summary>
        /// Only Position moves here; AutoCAD also scales and rotates the table.
        /// </summary>
        public override void TransformBy(Matrix3d m) => Position = m.Apply(Position);

        private static string Escape(string text) => text.Replace("\\", "\\\\").Replace("\n", "\\n").Replace("|", "\\p");

        private static string Unescape(string text)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < text.Length; i++)
            {
                if (text[i] != '\\' || i + 1 == text.Length) { sb.Append(text[i]); continue; }
                var next = text[++i];
                sb.Append(next == 'n' ? '\n' : next == 'p' ? '|' : next);
            }
            return sb.ToString();
        }

        /// <summary>Cells are written "row,column:text", joined by '|', the text with \n for a line break.</summary>
        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            Position = r.Point("at", Position);
            int rows = r.Integer("rows", Rows.Count), columns = r.Integer("columns", Columns.Count);
            if (r.Reading) SetSize(rows, columns);
            var widths = r.List("widths", Columns.Select(c => c.Width).ToArray(), DrawingRecord.Format, p => DrawingRecord.ParseNumber(p[0]));
            for (int c = 0; c < widths.Length && c < columns; c++) Columns[c].Width = widths[c];
            merged = r.List("merged", merged.ToArray(), m => m.ToString(), p => CellRange.Create(this, int.Parse(p[0]), int.Parse(p[1]), int.Parse(p[2]), int.Parse(p[3]))).ToList();
            var cells = new List<string>();
            for (int row = 0; row < rows && !r.Reading; row++)
                for (int c = 0; c < columns; c++)
                    if (CellGrid[row, c].TextString.Length > 0) cells.Add(row + "," + c + ":" + Escape(CellGrid[row, c].TextString));
            var text = r.Text("cells", r.Reading ? null : string.Join("|", cells));
            if (!r.Reading || text == null) return;
            foreach (var cell in System.Text.RegularExpressions.Regex.Split(text, @"(?<!\\)\|"))
            {
                int colon = cell.IndexOf(':');
                var at = cell.Substring(0, colon).Split(',');
                CellGrid[int.Parse(at[0]), int.Parse(at[1])].TextString = Unescape(cell.Substring(colon + 1));
            }
        }
    }
}
