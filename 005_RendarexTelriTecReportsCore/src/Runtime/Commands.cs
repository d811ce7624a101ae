/*
 * Registers this module's AutoCAD commands; each CommandMethod string is the name typed at the
 * command line. Four of them forward to CommandUtils, and SUMMON_VF_EDITOR opens the cross-section
 * editor as a modal window with no transaction.
 */
using Autodesk.AutoCAD.Runtime;
using Rendarex.TelriTec.Reports.Core.Controller.Reports;
using Rendarex.TelriTec.Reports.Core.Model;
using Rendarex.TelriTec.Reports.Core.View.Windows;
using Newtonsoft.Json.Linq;
using System.Windows;

namespace Rendarex.TelriTec.Reports.Core.Runtime
{
    public class Commands
    {
        [CommandMethod("SUMMON_VF_EDITOR")]
        public void SummonVFEditor()
        {
            var window = new CrossSectionEditorWindow();
            window.ShowDialog();
        }

        [CommandMethod("CL_REPORT_SLOPE_ELEMENT_ROW")]
        public void SummonSlopeElementReport()
        {
            CommandUtils.SummonSlopeElementRowReport();
        }

        [CommandMethod("CL_REPORT_RECTAS_CURVAS_ROW")]
        public void SummonRectasCurvasReport()
        {
            CommandUtils.SummonRectasCurvesReport();
        }

        [CommandMethod("CL_REPORT_EARTH_CUBICATION_ROW")]
        public void SummonEarthCubicationReport()
        {
            CommandUtils.SummonEarthCubicReport();
        }

        [CommandMethod("DEV_SNOOP_ALIGNMENT")]
        public void SnoopAlignment()
        {
            CommandUtils.SnoopAlignment();
        }

        /// <summary>
        /// Same output as CommandUtils.PrintReportPath, but with no label and no try/catch, so an
        /// error from HtmlReport reaches AutoCAD.
        /// </summary>
        [CommandMethod("DEV_PRINT_REPORT")]
        public void PrintReport()
        {
            var ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;

            var report = new HtmlReport("RectasCurvasView.html");

            ed.WriteMessage(report.ReportFolder);
        }
    }
}
