/*
 * Transaction callbacks that take the document and an open transaction, read one database object
 * and return a result without writing.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

using doc = Autodesk.AutoCAD.ApplicationServices.Document;

namespace Rendarex.SelneLor.Control.Transactions
{
    public class DbTransactions
    {
        #region ENTITY OPENERS
        internal static Entity OpenEntity(doc doc, Transaction tr, params ObjectId[] objIds)
        {
            Entity ent = null;

            // Only the first id is used, and an invalid id or an object that is not an Entity
            // leaves the result null.
            if (objIds.Length > 0 && objIds[0].IsValid)
                if (objIds[0].GetObject(OpenMode.ForRead) is Entity selObject)
                    ent = selObject;

            return ent;
        }

        #endregion ENTITY OPENERS

        #region DATABASE CHECKERS




        /// <summary>Verifica si el espacio actual de la aplicación es el modelo</summary>
        /// <param name="doc">Documento activo</param>
        internal static bool CheckModelSpace(doc doc, Transaction tr, params object[] trParameters)
        {
            var btRecord = doc.Database.CurrentSpaceId.GetObject(OpenMode.ForRead) as BlockTableRecord;
            // Both names are upper-cased, so the check ignores case, and any paper space layout
            // returns false.
            return btRecord.Name.ToUpper() == BlockTableRecord.ModelSpace.ToUpper();
        }
        #endregion DATABASE CHECKERS
    }
}
