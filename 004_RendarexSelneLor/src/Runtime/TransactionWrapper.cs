/*
 * Runs a delegate inside one transaction on the active drawing's database. The delegate gets the
 * document, the open transaction and the caller's parameters, and its result is returned after a
 * commit. If the delegate throws, the transaction is aborted and the exception rethrown, so none
 * of its changes are kept.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;
using System;

namespace Rendarex.SelneLor.Runtime
{
    public class TransactionWrapper<Input, Output>
    {

        /// <summary>
        /// Through params, the action takes any number of Input values; AutoCADLayer, for instance,
        /// passes a name and a color as objects.
        /// </summary>
        public delegate Output ActionTransaction(Document doc, Transaction tr, params Input[] trParameters);
        private ActionTransaction trAction;

        public TransactionWrapper(ActionTransaction action)
        {
            trAction = action;
        }

        public Output Run(params Input[] trParameters)
        {
            Output response = default;
            // The document is looked up on each Run, so a wrapper built once acts on whichever
            // drawing is active at call time.
            Document doc = Application.DocumentManager.MdiActiveDocument;
            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                try
                {
                    response = trAction(doc, tr, trParameters);
                    tr.Commit();
                }
                catch (Exception ex)
                {
                    tr.Abort();
                    throw ex;
                }
            }

            return response;
        }
    }
}
