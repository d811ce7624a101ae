// Stand-in's drawing file: plain text, one object a line, "KIND key=value ...", values with spaces in
// double quotes. Read by the host's --drawing and written by its SAVE command; LIST prints the same lines.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>One line of the drawing file. Exchange methods read a value when loading and write it when saving.</summary>
    public class DrawingRecord
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        private readonly Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly List<string> order = new List<string>();
        public string Kind { get; }
        public bool Reading { get; }
        /// <summary>The drawing being read or written, where handles are looked up.</summary>
        public Database Database { get; set; }

        public DrawingRecord(string kind, bool reading) { Kind = kind; Reading = reading; }

        public static DrawingRecord Parse(string line)
        {
            var tokens = Tokenize(line);
            var record = new DrawingRecord(tokens[0].ToUpperInvariant(), true);
            foreach (var token in tokens.Skip(1))
            {
                int eq = token.IndexOf('=');
                if (eq < 0) throw new FormatException("Expected key=value: " + token);
                record.values[token.Substring(0, eq)] = token.Substring(eq + 1);
            }
            return record;
        }

        private static List<string> Tokenize(string line)
        {
            var tokens = new List<string>();
            var current = new StringBuilder();
            bool quoted = false, any = false;
            foreach (var c in line)
            {
                if (c == '"') { quoted = !quoted; any = true; }
                else if (char.IsWhiteSpace(c) && !quoted)
                {
                    if (any) tokens.Add(current.ToString());
                    current.Clear(); any = false;
                }
                else { current.Append(c); any = true; }
            }
            if (any) tokens.Add(current.ToString());
            return tokens;
        }

        public bool Has(string key) => values.ContainsKey(key);

        public string Text(string key, string value)
        {
            if (Reading) return values.TryGetValue(key, out var v) ? v : value;
            if (value != null) { values[key] = value; order.Add(key); }
            return value;
        }

        /// <summary>Reads the value, or writes it and gives it back as it was: only the file's text is rounded.</summary>
        private T Value<T>(string key, T value, Func<T, string> write, Func<string, T> read)
        {
            if (Reading) return Has(key) ? read(values[key]) : value;
            Text(key, write(value));
            return value;
        }

        public double Number(string key, double value) => Value(key, value, Format, ParseNumber);

        public int Integer(string key, int value) => (int)Number(key, value);

        public bool Flag(string key, bool value) => Text(key, value ? "1" : "0") == "1";

        public Point3d Point(string key, Point3d value) => Value(key, value, FormatPoint, ParsePoint);

        /// <summary>Vertices with their bulges, written "x,y,bulge" joined by ';'.</summary>
        public List<(Point2d Point, double Bulge)> BulgeVertices(string key, IList<Point2d> points, IList<double> bulges) =>
            List(key, points.Select((p, i) => (p, bulges[i])).ToArray(),
                v => Format(v.Item1.X) + "," + Format(v.Item1.Y) + "," + Format(v.Item2),
                p => (new Point2d(ParseNumber(p[0]), ParseNumber(p[1])), p.Length > 2 ? ParseNumber(p[2]) : 0)).ToList();

        /// <summary>Another object of the drawing, by its handle.</summary>
        public ObjectId Reference(string key, ObjectId value)
        {
            var text = Text(key, Reading || value.IsNull ? null : value.Handle.ToString());
            return !Reading || text == null ? value : ByHandle(text);
        }

        public ObjectId ByHandle(string handle) => Database.GetObjectId(false, new Handle(long.Parse(handle, NumberStyles.HexNumber)), 0);

        public T[] List<T>(string key, T[] items, Func<T, string> write, Func<string[], T> read)
        {
            var text = Text(key, Reading || items.Length == 0 ? null : string.Join(";", items.Select(write)));
            if (!Reading || text == null) return items;
            return text.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(p => read(p.Split(','))).ToArray();
        }

        public static string Format(double value) => Math.Round(value, 9).ToString("R", Inv);
        public static double ParseNumber(string text) => double.Parse(text, Inv);
        public static string FormatPoint(Point3d p) => Format(p.X) + "," + Format(p.Y) + "," + Format(p.Z);

        public static Point3d ParsePoint(string text)
        {
            var parts = text.Split(',').Select(ParseNumber).ToArray();
            return new Point3d(parts[0], parts[1], parts.Length > 2 ? parts[2] : 0);
        }

        public override string ToString() =>
            Kind + string.Concat(order.Select(k => " " + k + "=" + (values[k].Any(char.IsWhiteSpace) || values[k].Length == 0 ? "\"" + values[k] + "\"" : values[k])));
    }

    /// <summary>
    /// Stands where AutoCAD reads and writes binary DWG through Database.ReadDwgFile and SaveAs.
    /// Here a drawing is this text format instead, and any DBObject kind with a parameterless
    /// constructor can appear in it under its upper-cased type name.
    /// </summary>
    public static class DrawingFile
    {
        private static readonly Dictionary<string, Type> Kinds = typeof(DBObject).Assembly.GetTypes()
            .Where(t => typeof(DBObject).IsAssignableFrom(t) && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null)
            .GroupBy(t => t.Name.ToUpperInvariant()).ToDictionary(g => g.Key, g => g.First());

        /// <summary>Loads the objects of the file into the database: entities into model space unless space=paper.</summary>
        public static void Load(Database db, string path)
        {
            int number = 0;
            foreach (var raw in File.ReadAllLines(path))
            {
                number++;
                var line = raw.Trim();
                if (line.Length == 0 || line.StartsWith("#")) continue;
                try { Add(db, DrawingRecord.Parse(line)); }
                catch (Exception e) { throw new FormatException(path + ":" + number + ": " + e.Message, e); }
            }
        }

        private static void Add(Database db, DrawingRecord record)
        {
            if (record.Kind == "CURRENT")
            {
                db.CurrentSpaceId = record.Text("space", "model") == "paper" ? db.PaperSpace.ObjectId : db.ModelSpace.ObjectId;
                return;
            }
            if (!Kinds.TryGetValue(record.Kind, out var type)) throw new FormatException("Unknown kind " + record.Kind);
            var obj = (DBObject)Activator.CreateInstance(type);
            record.Database = db;
            long handle = record.Has("handle") ? long.Parse(record.Text("handle", null), NumberStyles.HexNumber) : 0;
            obj.Exchange(record);
            if (obj is SymbolTableRecord str)
            {
                var table = obj is LayerTableRecord ? db.LayerTableId : obj is BlockTableRecord ? db.BlockTableId : db.RegAppTableId;
                ((SymbolTable)table.Target).AddRecord(str, handle);
            }
            else if (obj is Entity entity)
            {
                var space = record.Text("space", "model") == "paper" ? db.PaperSpace : db.ModelSpace;
                db.AddObject(entity, handle);
                space.AppendEntity(entity);
            }
            else db.AddObject(obj, handle);
        }

        /// <summary>One line for the object, as the file holds it.</summary>
        public static string Describe(DBObject obj)
        {
            var record = new DrawingRecord(obj.GetType().Name.ToUpperInvariant(), false);
            record.Text("handle", obj.Handle.ToString());
            if (obj is Entity e && e.OwnerId == obj.Database?.PaperSpace.ObjectId) record.Text("space", "paper");
            obj.Exchange(record);
            return record.ToString();
        }

        /// <summary>The objects that a drawing file holds: named layers, blocks and applications, then every other object.</summary>
        public static IEnumerable<DBObject> Contents(Database db) =>
            db.Objects.Where(o => !(o is SymbolTable) && !(o is SymbolTableRecord r && (r.Name == "0" || r.Name == "ACAD" || r.Name.StartsWith("*"))) && !(o is PolylineVertex3d));

        public static void Save(Database db, string path)
        {
            var lines = Contents(db).Select(Describe).ToList();
            if (db.CurrentSpaceId == db.PaperSpace.ObjectId) lines.Add("CURRENT space=paper");
            File.WriteAllLines(path, lines);
        }
    }
}
