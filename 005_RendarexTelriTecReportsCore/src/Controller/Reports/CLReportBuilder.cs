/*
 * Fills an HTML template to make a CL report. The constructor builds the controller from its type
 * and loads its template. CreateReport then swaps the placeholders for the headers and rows, and
 * Save writes the result to a timestamped file. CreateHeaders and GetReportData must be set before
 * CreateReport runs, or invoking them throws. Save writes whatever CreateReport last built.
 */
namespace Rendarex.TelriTec.Reports.Core.Controller.Reports {
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Net;

    using Assets;
    using CL;
    using Model;

    /// <summary>
    /// Builds a CL report: the controller names the template and the table's header row, CreateHeaders
    /// gives the report's headers and GetReportData the rows of the chosen entity.
    /// </summary>
    public class CLReportBuilder<T> where T : IHTMLReportable {
        private readonly CLReportController controller;
        private readonly HtmlReport report;
        private string content;

        public Func<CLReportHeaders> CreateHeaders;
        public Func<object, IEnumerable<T>> GetReportData;

        public CLReportBuilder(Type controllerType) {
            // controllerType must be a CLReportController subclass with a public parameterless
            // constructor, or Activator or the cast throws.
            controller = (CLReportController)Activator.CreateInstance(controllerType);
            report = new HtmlReport(controller.TemplateName);
        }

        public void CreateReport(object data) {
            var headers = CreateHeaders();
            // Header texts are HTML-encoded, but the year, the controller's header row and the
            // rows' HTML go in as they are. Each Replace swaps every occurrence of its
            // placeholder.
            content = report.Template
                .Replace("{{REPORT_TYPE}}", WebUtility.HtmlEncode(headers.ReportType))
                .Replace("{{MONTH}}", WebUtility.HtmlEncode(headers.Month))
                .Replace("{{YEAR}}", headers.Year.ToString())
                .Replace("{{ROAD}}", WebUtility.HtmlEncode(headers.Road))
                .Replace("{{SECTOR}}", WebUtility.HtmlEncode(headers.Sector))
                .Replace("{{DM}}", WebUtility.HtmlEncode(headers.Dm))
                .Replace("{{ADM}}", WebUtility.HtmlEncode(headers.ADm))
                .Replace("{{TABLE_HEADER}}", controller.TableHeader)
                .Replace("{{TABLE_BODY}}", string.Concat(GetReportData(data).Select(row => row.ToHTMLFormat())));
        }

        /// <summary>
        /// Writes the report to the reports folder; the message is the file's path, or the error.
        /// </summary>
        public bool Save(out string message, out string path) {
            // The _yyyyMMdd_HHmmss_fff stamp uses local time to the millisecond, so reports from
            // the same template saved at different moments get different names.
            path = Path.Combine(report.ReportFolder,
                Path.GetFileNameWithoutExtension(controller.TemplateName) + DateTime.Now.ToString("_yyyyMMdd_HHmmss_fff") + ".html");
            try {
                // Creating the folder first lets a save succeed where the folder is absent; the
                // call does nothing when it already exists.
                Directory.CreateDirectory(report.ReportFolder);
                File.WriteAllText(path, content);
                message = path;
                return true;
            }
            catch(Exception err) {
                // On failure the path is reset to null, so callers should test the return value.
                message = string.Format(Strings.ERR_SAV_FILE, err.Message);
                path = null;
                return false;
            }
        }
    }
}
