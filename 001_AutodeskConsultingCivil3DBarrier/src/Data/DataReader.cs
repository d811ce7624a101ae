/*
 * Collects drawing data into a DataContainer. It walks model space in the given database and
 * passes each block reference and alignment to the container. It then keeps only the first post
 * and terminal block of each name, and finally adds every layer record, all inside one transaction
 * that is committed before returning.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using System.Linq;

namespace Autodesk.Consulting.Civil3D.Barriers.Data
{
    class DataReader
    {
        public DataContainer Extract(Database acCurDb, Validations validations)
        {
            var dataContainer = new DataContainer();

            // The transaction is committed so that, nested in the caller's transaction, the objects
            // it hands back stay open until the caller's transaction ends.
            using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction())
            {
                var modelSpace = acTrans.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(acCurDb), OpenMode.ForRead, false) as BlockTableRecord;
                foreach (var objectId in modelSpace)
                {
                    DBObject dbObject = acTrans.GetObject(objectId, OpenMode.ForRead);
                    if (dbObject is BlockReference)
                    {
                        dataContainer.Add(dbObject);
                    }
                    if (dbObject is Alignment)
                    {
                        dataContainer.Add(dbObject);
                    }
                }

                // Remove duplicates
                dataContainer._blockPostList = dataContainer._blockPostList.GroupBy(i => i.Name).Select(j => j.First()).ToList();
                dataContainer._blockTerminalList = dataContainer._blockTerminalList.GroupBy(i => i.Name).Select(j => j.First()).ToList();

                // Layers come from the layer table, not model space, so layers with no entities
                // are included too.
                var layerTable = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead) as LayerTable;
                foreach (var layerId in layerTable)
                {
                    var acLyrTblRec = acTrans.GetObject(layerId, OpenMode.ForRead) as LayerTableRecord;
                    dataContainer.Add(acLyrTblRec);
                }
                acTrans.Commit();
            }

            return dataContainer;
        }
    }
}
