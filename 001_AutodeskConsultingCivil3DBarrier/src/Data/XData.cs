using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Consulting.Civil3D.Barriers.Data
{
    /// <summary>
    /// Extended data kept under this application's name: an alignment's barrier settings as "key" and
    /// value text pairs, and the marker on every object a barrier is built from.
    /// </summary>
    public static class XData
    {
        public const string XDataAppName = "ACC_BARRIERS";
        public const string XDataValue = "ACC_BARRIER_OBJECT";

        private static Database Db => HostApplicationServices.WorkingDatabase;

        /// <summary>The values the object keeps under this application, without its name.</summary>
        private static List<TypedValue> Values(DBObject obj) =>
            obj.GetXDataForApplication(XDataAppName)?.AsArray().Skip(1).ToList() ?? new List<TypedValue>();

        private static TypedValue Text(string text) => new TypedValue((int)DxfCode.ExtendedDataAsciiString, text);

        /// <summary>Registers the application in the drawing when it lacks it.</summary>
        private static void RegisterApplication(Transaction tr, string application)
        {
            var table = (RegAppTable)tr.GetObject(Db.RegAppTableId, OpenMode.ForRead);
            if (table.Has(application)) return;
            table.UpgradeOpen();
            var record = new RegAppTableRecord { Name = application };
            table.Add(record);
            tr.AddNewlyCreatedDBObject(record, true);
        }

        /// <summary>Keeps the value after the key, replacing the key's earlier value.</summary>
        public static bool SetObjectXData(string key, object value, DBObject obj)
        {
            using (var tr = Db.TransactionManager.StartTransaction())
            {
                RegisterApplication(tr, XDataAppName);
                var target = tr.GetObject(obj.ObjectId, OpenMode.ForWrite);
                var values = Values(target);
                int at = 0;
                while (at + 1 < values.Count && (string)values[at].Value != key) at += 2;
                if (at + 1 < values.Count) values[at + 1] = Text(Convert.ToString(value));
                else values.AddRange(new[] { Text(key), Text(Convert.ToString(value)) });
                values.Insert(0, new TypedValue((int)DxfCode.ExtendedDataRegAppName, XDataAppName));
                target.XData = new ResultBuffer(values.ToArray());
                tr.Commit();
                return true;
            }
        }

        /// <summary>The value text kept after the key, or null when the object holds no such key.</summary>
        public static string ExtractXDataFromDbObject(string key, DBObject obj)
        {
            var values = Values(obj);
            for (int i = 0; i + 1 < values.Count; i += 2)
                if ((string)values[i].Value == key) return (string)values[i + 1].Value;
            return null;
        }

        public static void AddXDataToObject(Entity entity, string application, string value)
        {
            using (var tr = Db.TransactionManager.StartTransaction())
            {
                RegisterApplication(tr, application);
                tr.GetObject(entity.ObjectId, OpenMode.ForWrite).XData = new ResultBuffer(
                    new TypedValue((int)DxfCode.ExtendedDataRegAppName, application), Text(value));
                tr.Commit();
            }
        }

        /// <summary>Erases the model space objects whose data for the application holds the value.</summary>
        public static void EraseObjectsWithXData(string application, string value)
        {
            using (var tr = Db.TransactionManager.StartTransaction())
            {
                var modelSpace = (BlockTableRecord)tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForRead);
                foreach (ObjectId id in modelSpace)
                {
                    var obj = tr.GetObject(id, OpenMode.ForRead);
                    var data = obj.GetXDataForApplication(application);
                    if (data != null && data.AsArray().Skip(1).Any(v => Equals(v.Value, value)))
                    {
                        obj.UpgradeOpen();
                        obj.Erase();
                    }
                }
                tr.Commit();
            }
        }
    }
}
