/*
 * Plain settable holder for report header values: report type, month, year, road, sector, Dm and
 * ADm.
 */
namespace Rendarex.TelriTec.Reports.Core.Model
{
    public class CLReportHeaders
    {
        public string ReportType { get; set; }
        public string Month { get; set; }
        public int Year { get; set; }
        public string Road { get; set; }
        public string Sector { get; set; }
        public string Dm { get; set; }
        public string ADm { get; set; }
    }
}
