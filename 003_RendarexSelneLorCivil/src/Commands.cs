/*
 * Registers four AutoCAD commands. RTUTM and CCMEX hand off to shared routines in
 * Rendarex.SelneLor.Commands, the CCMEX one with a CCCivSelectionOptions. CCALIMEX opens the
 * alignment table dialog, and "editor" shows a cross-section editor window modally. Before the
 * alignment dialog opens, a CCCIV_Langle is created on first use and kept in a static field. Its
 * constructor sets the culture of the resource classes the dialog reads, so their labels resolve
 * in that language.
 */
using Autodesk.Civil.DatabaseServices;
using Rendarex.SelneLor.Civil.Model;
using Rendarex.SelneLor.Civil.View;
using Rendarex.SelneLor.Model;
using System;
using System.Windows;
using sw = System.Windows.Forms;

namespace Rendarex.SelneLor.Civil
{

    public class Commands
    {
		#region Varibles

		private static CCCIV_Langle CurrentLangle;

		#endregion

		#region Comandos
        [Autodesk.AutoCAD.Runtime.CommandMethod("RTUTM")]
        public void CreateGrid()
        {
			Rendarex.SelneLor.Commands.CreateGridCMD();
        }

        [Autodesk.AutoCAD.Runtime.CommandMethod("CCMEX")]
        public void ShowCC()
        {
            Rendarex.SelneLor.Commands.CreateShowCC(new CCCivSelectionOptions());
        }
        [Autodesk.AutoCAD.Runtime.CommandMethod("CCALIMEX")]
        public void ShowCC_Civil()
        {
            CreateShowCC_Civil();
        }

        [Autodesk.AutoCAD.Runtime.CommandMethod("editor")]
        public void SummonVFEditor()
        {
            Rendarex.TelriTec.Reports.Core.View.Windows.CrossSectionEditorWindow editor = new Rendarex.TelriTec.Reports.Core.View.Windows.CrossSectionEditorWindow();
            editor.ShowDialog();
        }
        #endregion

        public static void CreateShowCC_Civil()
        {
            try
            {
                // The culture must be set before the dialog is constructed, or its resource
                // strings load in the default culture; the null check keeps later calls from
                // rebuilding it.
                if (CurrentLangle == null)
                    CurrentLangle = new CCCIV_Langle();
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(new CC_Aligment_Dialog());
            }
            catch (System.Exception ex)
            {
                // Any failure while opening the dialog is printed on the active document's command
                // line rather than propagated to AutoCAD.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(ex.Message);
            }
        }
    }
}
