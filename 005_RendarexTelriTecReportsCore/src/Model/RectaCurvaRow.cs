/*
 * One report row for an alignment vertex: its name, eight numeric values and an observation
 * string. ToHTMLFormat renders the row as a single HTML table row. Numbers go through
 * ReportUtils.FormatDouble and strings go in as they are, then AddTableRow wraps the cells.
 * ToString gives a short label built from the vertex name and the running total.
 */
using Autodesk.Aec.DatabaseServices;
using Rendarex.TelriTec.Reports.Core.Controller;

namespace Rendarex.TelriTec.Reports.Core.Model
{
    public class RectaCurvaRow: Controller.Reports.CL.IHTMLReportable
    {
        public string VertexName;
        public double Angle;
        public double Distance;
        public double Radius;
        public double Clot;
        public double Tangent;
        public double Desarrollo;
        public double Rectas;    
        public double DistanceTotal;
        public string OBS;

        /// <summary>
        /// Ten cells in field order, all with the same class and a last argument of 0; VertexName
        /// and OBS are passed unformatted, so a null string reaches AddTableData as null.
        /// </summary>
        public string ToHTMLFormat()
        {
            string rows = "";
            string trData = "";
            string clase = "tg-baqh-none-center";

            rows += ReportUtils.AddTableData(rows, VertexName, clase, 0);
            rows += ReportUtils.AddTableData(rows, ReportUtils.FormatDouble(Angle), clase, 0);
            rows += ReportUtils.AddTableData(rows, ReportUtils.FormatDouble(Distance), clase, 0);
            rows += ReportUtils.AddTableData(rows, ReportUtils.FormatDouble(Radius), clase, 0);
            rows += ReportUtils.AddTableData(rows, ReportUtils.FormatDouble(Clot), clase, 0);
            rows += ReportUtils.AddTableData(rows, ReportUtils.FormatDouble(Tangent), clase, 0);
            rows += ReportUtils.AddTableData(rows, ReportUtils.FormatDouble(Desarrollo), clase, 0);
            rows += ReportUtils.AddTableData(rows, ReportUtils.FormatDouble(Rectas), clase, 0);
            rows += ReportUtils.AddTableData(rows, ReportUtils.FormatDouble(DistanceTotal), clase, 0);
            rows += ReportUtils.AddTableData(rows, OBS, clase, 0);

            trData += ReportUtils.AddTableRow(trData, rows, "");

            return trData;
        }

        /// <summary>
        /// N2 formats with the current culture and two decimals: VertexName "V1" and DistanceTotal
        /// 1234.5 give "V1: 1,234.50" under an English culture.
        /// </summary>
        public override string ToString()
        {
            return $"{VertexName}: {DistanceTotal:N2}";
        }
    }
}
