namespace Rendarex.TelriTec.Reports.Core.Controller.Reports {
    using System;
    using System.IO;

    /// <summary>
    /// An HTML report filled from a template that ships beside the assembly and written to the
    /// reports folder in the user's documents.
    /// </summary>
    public class HtmlReport {
        public HtmlReport(string templateName) {
            TemplateName = templateName;
        }

        public string TemplateName { get; }

        public string ReportFolder =>
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), AppVersionDataCL.PRODUCT_NAME);

        public string Template =>
            File.ReadAllText(Path.Combine(Path.GetDirectoryName(typeof(HtmlReport).Assembly.Location), "Templates", TemplateName));
    }
}
