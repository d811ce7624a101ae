/*
 * Runs a delegate inside one transaction on the active document's database, passing it the
 * document, the transaction and any parameters. It commits when the delegate returns and aborts
 * when it throws.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;

namespace Rendarex.SelneLor.Runtime
{
  public class TransactionVoidWrapper<Input>
  {
    public delegate void ActionTransaction(Autodesk.AutoCAD.ApplicationServices.Document doc, Transaction tr, params Input[] trParameters);
    private ActionTransaction trAction;

    public TransactionVoidWrapper(ActionTransaction action)
    {
      trAction = action;
    }

    public void Run(params Input[] trParameters)
    {
      Autodesk.AutoCAD.ApplicationServices.Document doc = Application.DocumentManager.MdiActiveDocument;

      using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
      {
        try
        {
          trAction(doc, tr, trParameters);
          tr.Commit();
        }
        catch (System.Exception e)
        {
          // Abort discards every change the action made before it failed, and the exception then
          // goes on to the caller.
          tr.Abort();
          throw e;
        }
      }
    }
  }
}
