using Es = Rendarex.SelneLor.Resources.Errors;

using Rendarex.SelneLor.Runtime;

using AcDb = Autodesk.AutoCAD.DatabaseServices;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Rendarex.SelneLor.Control.Transactions;
using Rendarex.SelneLor.Model;
using Autodesk.AutoCAD.Colors;

namespace Rendarex.SelneLor.Control
{
    public class Drawer
    {

        /// <summary>
        /// Dibuja un rectangulo delimitador en base a la esquina superior izquierda e inferio derecha del cuadro de delimitación. 
        /// </summary>
        /// <param name="min">Punto inferior del cuadro</param>
        /// <param name="max">Punto superior del cuadro</param>
        /// <param name="layerName">Nombre de la capa: Por defecto esta en 0 o Defpoints</param>
        public static ObjectId BoundingBox(Point3d min, Point3d max, string layerName = "0")
        {

            // Corners run counter-clockwise from min for a min below and left of max.
            var points = new Point2d[]
                {
                    new Point2d (min.X,min.Y),
                    new Point2d (min.X,max.Y),
                    new Point2d (max.X,max.Y), 
                    new Point2d (max.X,min.Y)
                };
            var pl = new Polyline();

            for (int i = 0; i < points.Length; i++)
                pl.AddVertexAt(i, points[i], 0.0, 0.0, 0.0);
            pl.Layer = layerName;
            pl.Closed = true;

            // Dibujado con transacción
            var drawWrapper = new TransactionWrapper<Entity, ObjectIdCollection>(DrawerTransactions.DrawEntityTransaction);
            // The result holds one id per appended entity, in input order.
            var idCollection = drawWrapper.Run(pl);

            // si es que se dibuja entonces el primer elemento del grillado pasa a ser el objectid de la polilinea delimitadora del plano
            return idCollection.Count > 0 ? idCollection[0] : new ObjectId();
        }



        internal static ObjectIdCollection Entity(params Entity[] ents)
        {
            var drawWrapper = new TransactionWrapper<Entity, ObjectIdCollection>(DrawerTransactions.DrawEntityTransaction);

            return drawWrapper.Run(ents);
        }

        /// <summary>
        /// startIndex is the first label number; plStartIndex is the vertex that receives it.
        /// </summary>
        internal static void Tag(Polyline pl,int plStartIndex, bool isNextDirection, int startIndex, double txtHeight)
        {
            if (pl != null)
            {
                // Built before drawing so the text layer exists when DBText is assigned to it.
                var cclayer = new AutoCADLayer("C-ANOT-CC-VERT", App_Constants.LAYER_CC_TXT_COLOR);

                var txtWrap = new TransactionVoidWrapper<object>(DrawerTransactions.DrawPolylineVertices);
                txtWrap.Run(pl, startIndex, isNextDirection, plStartIndex, txtHeight);
            }
        }


    }
}
