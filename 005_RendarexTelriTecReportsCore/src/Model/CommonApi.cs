/*
 * Defines two report value types. One is a point with station, elevation and offset. The other is
 * a cut-and-fill row that renders itself as a single HTML table row through ReportUtils. The row
 * reads Surface, VolumeParcial and VolumeTotal from its Cut and Fill registries, so both
 * registries must be assigned before ToHTMLFormat is called.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace Rendarex.TelriTec.Reports.Core.Model
{
    public struct CivilCurvaMasa
    {
        public double Station, Elevation, Offset;

        /// <summary>
        /// Offset comes before elevation, unlike the field order: Station 10, Elevation 5, Offset 2
        /// gives "10, 2, 5".
        /// </summary>
        public override string ToString()
        {
            return $"{Station}, {Offset}, {Elevation}";
        }
    }

    public class EarthCubicationRow: Controller.Reports.CL.IHTMLReportable
    {
        public double DistAcum;
        public double DistParcial;

        public EarthCubicationRegistry Cut;
        public EarthCubicationRegistry Fill;

        public string ToHTMLFormat()
        {
            string rows = "";
            string trData = "";
            string clase = "tg-baqh-none-center";

            // Eight cells in a fixed order: two distances, then cut surface and volumes, then fill
            // surface and volumes. All share one class, and the last argument is 2 only for the
            // partial distance and the fill surface.
            rows += Controller.ReportUtils.AddTableData(rows, Controller.ReportUtils.FormatDouble(DistAcum), clase, 0);
            rows += Controller.ReportUtils.AddTableData(rows, Controller.ReportUtils.FormatDouble(DistParcial), clase, 2);
            // Cut and Fill are not null-checked, so an unassigned registry throws
            // NullReferenceException here.
            rows += Controller.ReportUtils.AddTableData(rows, Controller.ReportUtils.FormatDouble(Cut.Surface), clase, 0);
            rows += Controller.ReportUtils.AddTableData(rows, Controller.ReportUtils.FormatDouble(Cut.VolumeParcial), clase, 0);
            rows += Controller.ReportUtils.AddTableData(rows, Controller.ReportUtils.FormatDouble(Cut.VolumeTotal), clase, 0);
            rows += Controller.ReportUtils.AddTableData(rows, Controller.ReportUtils.FormatDouble(Fill.Surface), clase, 2);
            rows += Controller.ReportUtils.AddTableData(rows, Controller.ReportUtils.FormatDouble(Fill.VolumeParcial), clase, 0);
            rows += Controller.ReportUtils.AddTableData(rows, Controller.ReportUtils.FormatDouble(Fill.VolumeTotal), clase, 0);

            trData += Controller.ReportUtils.AddTableRow(trData, rows, "");

            return trData;
        }
    }
}
