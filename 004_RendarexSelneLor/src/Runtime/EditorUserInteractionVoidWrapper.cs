using System;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace Rendarex.SelneLor.Runtime
{
  /// <summary>
  /// Hides the dialog while the action prompts in the editor, then gives focus back to it.
  /// </summary>
  public class EditorUserInteractionVoidWrapper<Input>
  {
    public delegate void ActionTransaction(params Input[] trParameters);
    private ActionTransaction trAction;
    private System.Windows.Forms.Control Dialog;

    public EditorUserInteractionVoidWrapper(System.Windows.Forms.Control dialog, ActionTransaction action)
    {
      trAction = action;
      Dialog = dialog;
    }

    public void Run(params Input[] trParameters)
    {
      Autodesk.AutoCAD.ApplicationServices.Document doc = Application.DocumentManager.MdiActiveDocument;
      Editor ed = doc.Editor;
      Database db = doc.Database;

      // StartUserInteraction takes the dialog out of the way until End is called.
      using (EditorUserInteraction ui = ed.StartUserInteraction(Dialog))
      {
        try
        {
          // Invocar parametros (si los hay)
          trAction(trParameters);
        }
        catch (Exception e) { ed.WriteMessage(e.Message); }

        // Concluir iteracion del editor
        ui.End();
        // Runs even when the action fails, because the exception is reported above, so the dialog
        // always regains focus.
        Dialog.Focus();
      }
    }
  }
}
