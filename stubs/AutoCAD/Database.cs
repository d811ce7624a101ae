// Stand-in for Autodesk.AutoCAD.DatabaseServices: an in-memory drawing with handles, symbol tables,
// extended data and transactions that commit or abort.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum OpenMode { ForRead, ForWrite, ForNotify }

    public struct Handle
    {
        public long Value { get; }
        public Handle(long value) { Value = value; }
        public override string ToString() => Value.ToString("X");
    }

    public struct ObjectId : IEquatable<ObjectId>
    {
        internal readonly DBObject Target;
        internal ObjectId(DBObject target) { Target = target; }

        public static ObjectId Null => new ObjectId();
        public bool IsNull => Target == null;
        public bool IsValid => Target != null;
        public bool IsErased => Target != null && Target.IsErased;
        public Handle Handle => Target?.Handle ?? new Handle();
        public Database Database => Target?.Database;
        /// <summary>The id as a number: the handle's value.</summary>
        public long OldId => Handle.Value;

        /// <summary>
        /// The object comes back without any transaction being open; AutoCAD's ObjectId.GetObject
        /// goes through the top transaction and throws when none is open.
        /// </summary>
        public DBObject GetObject(OpenMode mode)
        {
            if (Target == null) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eNullObjectId");
            if (mode == OpenMode.ForWrite) Target.UpgradeOpen();
            return Target;
        }

        public bool Equals(ObjectId other) => ReferenceEquals(Target, other.Target);
        public override bool Equals(object obj) => obj is ObjectId id && Equals(id);
        public override int GetHashCode() => Target?.GetHashCode() ?? 0;
        public static bool operator ==(ObjectId a, ObjectId b) => a.Equals(b);
        public static bool operator !=(ObjectId a, ObjectId b) => !a.Equals(b);
        public override string ToString() => "(" + OldId + ")";
    }

    public class ObjectIdCollection : List<ObjectId>
    {
        public ObjectIdCollection() { }
        public ObjectIdCollection(IEnumerable<ObjectId> ids) : base(ids) { }
    }

    public class DBObject : IDisposable
    {
        private readonly Dictionary<string, List<TypedValue>> xdata = new Dictionary<string, List<TypedValue>>();
        internal long HandleValue;

        public Database Database { get; internal set; }
        public ObjectId ObjectId => Database == null ? ObjectId.Null : new ObjectId(this);
        public ObjectId Id => ObjectId;
        public Handle Handle => new Handle(HandleValue);
        public bool IsErased { get; private set; }
        public ObjectId OwnerId { get; internal set; }

        public void UpgradeOpen() => Database?.TransactionManager.RecordWrite(this);

        public void Erase() => Erase(true);
        /// <summary>
        /// Erasing upgrades the object to write by itself here, whereas AutoCAD throws
        /// eNotOpenForWrite unless the object was opened for write.
        /// </summary>
        public void Erase(bool erasing)
        {
            UpgradeOpen();
            IsErased = erasing;
        }

        /// <summary>All extended data: for each application a 1001 item with its name, then its values.</summary>
        public ResultBuffer XData
        {
            get
            {
                if (xdata.Count == 0) return null;
                var rb = new ResultBuffer();
                foreach (var app in xdata)
                {
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataRegAppName, app.Key));
                    foreach (var v in app.Value) rb.Add(v);
                }
                return rb;
            }
            set
            {
                // Each application named in the buffer has its data replaced; an application
                // with no values after its name loses its data.
                string app = null;
                foreach (var v in value.AsArray())
                {
                    if (v.TypeCode == (int)DxfCode.ExtendedDataRegAppName)
                    {
                        app = (string)v.Value;
                        if (Database != null && !Database.HasRegApp(app))
                            throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eRegappIdNotFound: " + app);
                        xdata[app] = new List<TypedValue>();
                    }
                    else if (app != null) xdata[app].Add(v);
                }
                foreach (var empty in xdata.Where(kv => kv.Value.Count == 0).Select(kv => kv.Key).ToList())
                    xdata.Remove(empty);
            }
        }

        public ResultBuffer GetXDataForApplication(string application)
        {
            if (!xdata.TryGetValue(application, out var values)) return null;
            var rb = new ResultBuffer(new TypedValue((int)DxfCode.ExtendedDataRegAppName, application));
            foreach (var v in values) rb.Add(v);
            return rb;
        }

        public virtual DBObject Clone()
        {
            var copy = (DBObject)MemberwiseClone();
            CopyCollections(copy);
            copy.Database = null;
            copy.HandleValue = 0;
            copy.OwnerId = ObjectId.Null;
            return copy;
        }

        public void Dispose() { }

        /// <summary>Reads or writes the object's values in a drawing file line: here its extended data,
        /// "code:value" items joined by ';', each application's starting with its 1001 item.</summary>
        internal virtual void Exchange(DrawingRecord r)
        {
            var inv = System.Globalization.CultureInfo.InvariantCulture;
            var text = r.Text("xdata", r.Reading || XData == null ? null
                : string.Join(";", XData.AsArray().Select(v => v.TypeCode + ":" + Convert.ToString(v.Value, inv))));
            if (!r.Reading || text == null) return;
            XData = new ResultBuffer(text.Split(';').Select(item =>
            {
                int colon = item.IndexOf(':'), code = int.Parse(item.Substring(0, colon));
                var value = item.Substring(colon + 1);
                return new TypedValue(code, code >= 1040 && code < 1060 ? double.Parse(value, inv)
                    : code >= 1060 && code < 1072 ? (object)int.Parse(value, inv) : value);
            }).ToArray());
        }

        /// <summary>Gives the copy its own lists and arrays, so that changing one leaves the other as it was.</summary>
        internal static void CopyCollections(object copy)
        {
            for (var t = copy.GetType(); t != null; t = t.BaseType)
                foreach (var f in t.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
                {
                    var value = f.GetValue(copy);
                    if (value is Array array) f.SetValue(copy, array.Clone());
                    else if (value is IDictionary dict && value.GetType().IsGenericType)
                    {
                        var d = (IDictionary)Activator.CreateInstance(value.GetType());
                        foreach (DictionaryEntry e in dict)
                            d[e.Key] = e.Value is IList l && l.GetType().IsGenericType ? Activator.CreateInstance(l.GetType(), l) : e.Value;
                        f.SetValue(copy, d);
                    }
                    else if (value is IList list && value.GetType().IsGenericType)
                        f.SetValue(copy, Activator.CreateInstance(value.GetType(), list));
                }
        }

        /// <summary>A copy of every field, to put back when a transaction aborts.</summary>
        internal Action Snapshot()
        {
            var saved = (DBObject)MemberwiseClone();
            CopyCollections(saved);
            return () =>
            {
                for (var t = GetType(); t != null; t = t.BaseType)
                    foreach (var f in t.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
                        f.SetValue(this, f.GetValue(saved));
            };
        }
    }

    public enum DxfCode
    {
        /// <summary>
        /// Only these two codes are defined in this stub; AutoCAD's DxfCode has many more members.
        /// </summary>
        ExtendedDataRegAppName = 1001, ExtendedDataAsciiString = 1000
    }

    public struct TypedValue
    {
        public short TypeCode { get; }
        public object Value { get; }
        public TypedValue(int typeCode, object value) { TypeCode = (short)typeCode; Value = value; }
    }

    public class ResultBuffer : IEnumerable, IDisposable
    {
        private readonly List<TypedValue> values = new List<TypedValue>();
        public ResultBuffer() { }
        public ResultBuffer(params TypedValue[] values) { this.values.AddRange(values); }
        public void Add(TypedValue value) => values.Add(value);
        public TypedValue[] AsArray() => values.ToArray();
        public IEnumerator GetEnumerator() => values.GetEnumerator();
        public void Dispose() { }
    }

    public class Transaction : IDisposable
    {
        private readonly TransactionManager manager;
        internal readonly List<Action> Undo = new List<Action>();
        internal readonly HashSet<DBObject> Written = new HashSet<DBObject>();
        private bool ended;

        internal Transaction(TransactionManager manager) { this.manager = manager; }

        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false);

        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased)
        {
            if (id.IsErased && !openErased) throw new Runtime.Exception(Runtime.ErrorStatus.WasErased, "eWasErased");
            return id.GetObject(mode);
        }

        public void AddNewlyCreatedDBObject(DBObject obj, bool add)
        {
            if (add && obj.Database == null) manager.Database.AddObject(obj);
        }

        public void Commit()
        {
            End();
            var parent = manager.Top;
            if (parent != null) { parent.Undo.AddRange(Undo); foreach (var o in Written) parent.Written.Add(o); }
        }

        public void Abort()
        {
            End();
            for (int i = Undo.Count - 1; i >= 0; i--) Undo[i]();
        }

        private void End()
        {
            if (ended) throw new InvalidOperationException("The transaction has ended.");
            ended = true;
            manager.Pop(this);
        }

        public void Dispose()
        {
            if (!ended) Abort();
        }
    }

    public class TransactionManager
    {
        private readonly Stack<Transaction> open = new Stack<Transaction>();
        internal Database Database { get; }
        internal TransactionManager(Database db) { Database = db; }

        public Transaction StartTransaction()
        {
            var tr = new Transaction(this);
            open.Push(tr);
            return tr;
        }

        internal Transaction Top => open.Count > 0 ? open.Peek() : null;

        internal void Pop(Transaction tr)
        {
            if (open.Count == 0 || open.Peek() != tr) throw new InvalidOperationException("Transactions must end in the reverse order of their start.");
            open.Pop();
        }

        internal void RecordWrite(DBObject obj)
        {
            var tr = Top;
            if (tr != null && tr.Written.Add(obj)) tr.Undo.Add(obj.Snapshot());
        }

        internal void RecordUndo(Action undo) => Top?.Undo.Add(undo);
    }

    public class Database
    {
        private readonly Dictionary<long, DBObject> objects = new Dictionary<long, DBObject>();
        private long nextHandle = 0x100;

        public TransactionManager TransactionManager { get; }
        public ObjectId BlockTableId { get; }
        public ObjectId LayerTableId { get; }
        public ObjectId RegAppTableId { get; }
        public ObjectId CurrentSpaceId { get; set; }
        public double Textsize { get; set; } = 2.5;
        public ObjectId Tablestyle { get; set; }

        public Database()
        {
            TransactionManager = new TransactionManager(this);
            BlockTableId = AddObject(new BlockTable());
            LayerTableId = AddObject(new LayerTable());
            RegAppTableId = AddObject(new RegAppTable());
            var blocks = (BlockTable)BlockTableId.Target;
            CurrentSpaceId = blocks.AddRecord(new BlockTableRecord { Name = BlockTableRecord.ModelSpace });
            blocks.AddRecord(new BlockTableRecord { Name = BlockTableRecord.PaperSpace });
            ((LayerTable)LayerTableId.Target).AddRecord(new LayerTableRecord { Name = "0" });
            ((RegAppTable)RegAppTableId.Target).AddRecord(new RegAppTableRecord { Name = "ACAD" });
        }

        /// <summary>Puts the object in the drawing with the next handle (or the one it brings), undone if the transaction aborts.</summary>
        internal ObjectId AddObject(DBObject obj, long handle = 0)
        {
            if (handle == 0) handle = nextHandle;
            if (objects.ContainsKey(handle)) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Duplicate handle " + handle.ToString("X"));
            nextHandle = Math.Max(nextHandle, handle + 1);
            obj.HandleValue = handle;
            obj.Database = this;
            objects[handle] = obj;
            TransactionManager.RecordUndo(() => { objects.Remove(handle); obj.Database = null; });
            return obj.ObjectId;
        }

        public bool TryGetObjectId(Handle handle, out ObjectId id)
        {
            id = objects.TryGetValue(handle.Value, out var obj) && !obj.IsErased ? obj.ObjectId : ObjectId.Null;
            return !id.IsNull;
        }

        /// <summary>
        /// createIfNotFound and identifier are ignored, so an unknown or erased handle always
        /// throws here; in AutoCAD, createIfNotFound set to true gives a new id for an unknown
        /// handle instead.
        /// </summary>
        public ObjectId GetObjectId(bool createIfNotFound, Handle handle, int identifier)
        {
            if (!TryGetObjectId(handle, out var id)) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eUnknownHandle");
            return id;
        }

        internal IEnumerable<DBObject> Objects => objects.Values.Where(o => !o.IsErased).OrderBy(o => o.HandleValue);

        internal BlockTableRecord ModelSpace => (BlockTableRecord)((BlockTable)BlockTableId.Target)[BlockTableRecord.ModelSpace].Target;
        internal BlockTableRecord PaperSpace => (BlockTableRecord)((BlockTable)BlockTableId.Target)[BlockTableRecord.PaperSpace].Target;
        internal bool HasRegApp(string name) => ((RegAppTable)RegAppTableId.Target).Has(name);
    }

    public static class HostApplicationServices
    {
        public static Database WorkingDatabase => ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument?.Database;
    }

    public static class SymbolUtilityServices
    {
        public static ObjectId GetBlockModelSpaceId(Database db) => db.ModelSpace.ObjectId;
    }

    public abstract class SymbolTableRecord : DBObject
    {
        public string Name { get; set; }
        internal override void Exchange(DrawingRecord r) => Name = r.Text("name", Name);
    }

    public abstract class SymbolTable : DBObject, IEnumerable<ObjectId>
    {
        private readonly List<SymbolTableRecord> records = new List<SymbolTableRecord>();

        public bool Has(string name) => Find(name) != null;

        public ObjectId this[string name] =>
            Find(name)?.ObjectId ?? throw new Runtime.Exception(Runtime.ErrorStatus.KeyNotFound, "eKeyNotFound: " + name);

        private SymbolTableRecord Find(string name) =>
            records.FirstOrDefault(r => !r.IsErased && string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));

        /// <summary>
        /// The table need not be open for write in this stub, unlike AutoCAD, which throws
        /// eNotOpenForWrite.
        /// </summary>
        public ObjectId Add(SymbolTableRecord record)
        {
            if (Has(record.Name)) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eDuplicateRecordName: " + record.Name);
            return AddRecord(record);
        }

        internal ObjectId AddRecord(SymbolTableRecord record, long handle = 0)
        {
            var id = Database.AddObject(record, handle);
            record.OwnerId = ObjectId;
            records.Add(record);
            Database.TransactionManager.RecordUndo(() => records.Remove(record));
            return id;
        }

        internal IEnumerable<SymbolTableRecord> Records => records.Where(r => !r.IsErased);

        public IEnumerator<ObjectId> GetEnumerator() => Records.Select(r => r.ObjectId).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class BlockTable : SymbolTable { }
    public class LayerTable : SymbolTable { }
    public class RegAppTable : SymbolTable { }
    public class RegAppTableRecord : SymbolTableRecord { }

    public class LayerTableRecord : SymbolTableRecord
    {
        public Colors.Color Color { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7);

        internal override void Exchange(DrawingRecord r)
        {
            base.Exchange(r);
            Color = Colors.Color.FromColorIndex(Color.ColorMethod, (short)r.Integer("color", Color.ColorIndex));
        }
    }

    public class BlockTableRecord : SymbolTableRecord, IEnumerable<ObjectId>
    {
        public const string ModelSpace = "*Model_Space";
        public const string PaperSpace = "*Paper_Space";
        private readonly List<Entity> entities = new List<Entity>();

        /// <summary>
        /// There is no write-open check on the record here. An entity already in the drawing is
        /// appended again without error, whereas AutoCAD throws eAlreadyInDb.
        /// </summary>
        public ObjectId AppendEntity(Entity entity)
        {
            var id = entity.Database == null ? Database.AddObject(entity) : entity.ObjectId;
            entity.OwnerId = ObjectId;
            entities.Add(entity);
            Database.TransactionManager.RecordUndo(() => entities.Remove(entity));
            return id;
        }

        internal IEnumerable<Entity> Entities => entities.Where(e => !e.IsErased);

        public IEnumerator<ObjectId> GetEnumerator() => Entities.Select(e => e.ObjectId).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
