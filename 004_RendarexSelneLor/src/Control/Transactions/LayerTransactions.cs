/*
 * Returns the id of a named layer, and creates the layer with the given color inside the caller's
 * transaction when the layer table lacks it.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Colors;
using AcCol = Autodesk.AutoCAD.Colors;
using Rendarex.SelneLor.Runtime;
namespace Rendarex.SelneLor.Control.Transactions
{
    public class LayerTransactions
    {
        public static ObjectId CreateLayerTransaction(Document currentDoc, Transaction tr, params object[] data)
        {
            // data must hold the name at index 0 and a Color at index 1, or the casts throw.
            var layerName = (string)data[0];
            var layerColor = (AcCol.Color)data[1];
            var layers = currentDoc.Database.LayerTableId.GetObject(OpenMode.ForRead) as LayerTable;
            ObjectId id;
            // An existing layer keeps its own color, and the table is upgraded for write only when
            // a record must be added.
            if (layers.Has(layerName))
            {
                id = layers[layerName];
                var lyr = id.GetObject(OpenMode.ForRead) as LayerTableRecord;
            }
            else
            {
                layers.UpgradeOpen();

                var lyr = new LayerTableRecord();
                lyr.Name = layerName;
                lyr.Color = layerColor;

                id = layers.Add(lyr);
                tr.AddNewlyCreatedDBObject(lyr, true);
            }

            return id;
        }

    }
}
