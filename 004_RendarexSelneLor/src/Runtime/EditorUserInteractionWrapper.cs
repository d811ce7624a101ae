/*
 * Runs a caller-supplied delegate while the editor takes input away from a Windows Forms dialog.
 * It returns the delegate's value, then ends the interaction and gives focus back to the dialog.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace Rendarex.SelneLor.Runtime
{
  public class EditorUserInteractionWrapper<Input, Output>
  {
    public delegate Output ActionTransaction(params Input[] trParameters);
    private ActionTransaction trAction;
    private System.Windows.Forms.Control Dialog;

    public EditorUserInteractionWrapper(System.Windows.Forms.Control dialog, ActionTransaction action)
    {
      trAction = action;
      Dialog = dialog;
    }

    public Output Run(params Input[] trParameters)
    {
      Output rv = default(Output);

      Autodesk.AutoCAD.ApplicationServices.Document doc = Application.DocumentManager.MdiActiveDocument;
      Editor ed = doc.Editor;
      Database db = doc.Database;

      // An exception from the action is not caught here, so End and Focus are skipped. The using
      // block still disposes the interaction.
      using (EditorUserInteraction ui = ed.StartUserInteraction(Dialog))
      {
        // Invocar parametros (si los hay)
        rv = trAction(trParameters);

        // Concluir iteracion del editor
        ui.End();
        Dialog.Focus();
      }
      return rv;
    }
  }
}
