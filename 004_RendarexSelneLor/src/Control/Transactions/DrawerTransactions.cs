using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;
using Rendarex.SelneLor.Model;
using Rendarex.SelneLor.Runtime;
namespace Rendarex.SelneLor.Control.Transactions
{
    public class DrawerTransactions
    {

        #region DRAWERS

        /// <summary> Dibuja uno o más entidades.</summary>
        internal static ObjectIdCollection DrawEntityTransaction(Document doc, Transaction tr, params Entity[] trParameters)
        {
            var ids = new ObjectIdCollection();
            // Entities go into the active space, model or a paper layout.
            var cSpace = doc.Database.CurrentSpaceId.GetObject(OpenMode.ForWrite) as BlockTableRecord;

            foreach (var item in trParameters)
            {
                ids.Add(cSpace.AppendEntity(item));
                // Registers each new entity so it is committed or discarded with the transaction.
                tr.AddNewlyCreatedDBObject(item, true);
            }
            return ids;

        }

        /// <summary> Dibuja el texto en el documento </summary>
        /// <param name="trParameters">pl: polilinea; start: el inicio de los números; way: el sentido de la dirección de los números, si es true; sighAfter, si es false; sighBefore</param>
        internal static void DrawPolylineVertices(Document doc, Transaction tr, params object[] trParameters)
        {
            // Argument order must match the Run call in Drawer.Tag: polyline, start number,
            // direction, start vertex, text height.
            var pl = trParameters[0] as Polyline;
            var start = (int)trParameters[1];
            var way = (bool)trParameters[2];
            var plStartIndex = (int)trParameters[3];
            var txtHeight = (double)trParameters[4];

            var index = GetPolylineVerticesInOrder(pl, plStartIndex, way);

            var cSpace = (BlockTableRecord)doc.Database.CurrentSpaceId.GetObject(OpenMode.ForWrite);
            for (int i = 0; i < index.Length; i++)
                CreatDBText(tr, cSpace, (start + i).ToString(), txtHeight, pl.GetPoint3dAt(index[i]));

        }

        /// <summary>Crea entidades de texto </summary>
        /// <param name="txtValue">Valor a dibujar</param>
        /// <param name="txtHeight">altura del texto</param>
        /// <param name="insPt">punto de inicio</param>
        private static void CreatDBText(Transaction tr, BlockTableRecord blkRec, string txtValue, double txtHeight, Point3d insPt)
        {
            var txt = new DBText
            {
                Height = txtHeight,
                Layer = "C-ANOT-CC-VERT",
                Position = insPt,
                TextString = txtValue
            };

            blkRec.AppendEntity(txt);
            tr.AddNewlyCreatedDBObject(txt, true);
        }

        /// <summary>
        /// Returns every vertex index once, starting at plIndex and wrapping around, e.g. 4
        /// vertices from 2 forward gives 2,3,0,1.
        /// </summary>
        public static int[] GetPolylineVerticesInOrder(Polyline pl, int plIndex, bool isNextDirection)
        {
            var poly = new int[pl.NumberOfVertices];
            if (isNextDirection == true)
            {
                // Recorre la polilinea en el sentido de sus vertices, sumando uno. Avanza a la derecha
                for (int i = 0; i < pl.NumberOfVertices; i++)
                {
                    poly[i] = plIndex;
                    // Reaching NumberOfVertices is the wrap signal, replaced by 0 before
                    // continuing from 1.
                    if (plIndex <= pl.NumberOfVertices - 1) plIndex++;
                    else { poly[i] = 0; plIndex = 1; }
                }
            }
            else
            {
                // Recorre la polilinea en el sentido contrario a sus vertices, restando uno. Avanza a la izquierda
                for (int i = 0; i < pl.NumberOfVertices; i++)
                {
                    poly[i] = plIndex;
                    // Reaching -1 is the wrap signal, replaced by the last index.
                    if (plIndex >= 0) plIndex--;
                    else { poly[i] = pl.NumberOfVertices - 1; plIndex = poly[i] - 1; }
                }
            }

            return poly;
        }

        #endregion DRAWERS

        #region HELPERS

        /// <param name="trParameters">trParameters[0]: The polyline to close</param>
        internal static void ClosePolyline(Document doc, Transaction tr, params Polyline[] trParameters)
        {
            if (trParameters.Length > 0)
            {
                var pl = trParameters[0].ObjectId.GetObject(OpenMode.ForWrite) as Polyline;
                // Drops the last vertex, which duplicates the first, before setting Closed so the
                // closing segment is not doubled.
                pl.RemoveVertexAt(pl.NumberOfVertices - 1);
                pl.Closed = true;
            }
        }

        #endregion HELPERS
    }
}
