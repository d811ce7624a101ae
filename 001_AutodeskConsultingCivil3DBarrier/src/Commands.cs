/*
 * Registers the BARRIERS command, which opens the Barriers window modally over AutoCAD.
 */
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Consulting.Civil3D.Barriers
{
    public class Commands
    {
        [CommandMethod("BARRIERS")]
        public void ShowBarriers()
        {
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalWindow(new Barriers());
        }
    }
}
