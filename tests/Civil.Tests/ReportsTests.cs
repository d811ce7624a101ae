/*
 * Builds reports in this process the way the windows' Ok button does and compares the cells of
 * each table body row. Report sets the invariant culture, builds and saves the HTML, then reads
 * the file and deletes it. It checks the fixed headers and the controller's table header before
 * cutting the rows out with regular expressions. Each report test passes a controller type, a
 * delegate that casts the data object back to its civil object, and that object. The last two
 * tests cover GetProperties on a plain line and the report-folder command run in the host.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;
using Rendarex.TelriTec.Reports.Core.Controller.CivilObjects;
using Rendarex.TelriTec.Reports.Core.Controller.Reports;
using Rendarex.TelriTec.Reports.Core.Controller.Reports.CL;
using Rendarex.TelriTec.Reports.Core.Model;
using Rendarex.TelriTec.Reports.Core.Runtime;
using Xunit;

namespace Civil.Tests
{
    /// <summary>005's reports as the windows' Ok button makes them, on examples/reports.txt, in this process.</summary>
    [Collection("In-process drawing")]
    public class ReportsTests
    {
        /// <summary>
        /// These fixed header values appear in the HTML exactly as the title and subtitle checked
        /// in Report.
        /// </summary>
        private static readonly CLReportHeaders Headers = new CLReportHeaders
        { ReportType = "Reporte de prueba", Month = "Marzo", Year = 2026, Road = "Ruta 5", Sector = "Norte", Dm = "1000", ADm = "1200" };

        /// <summary>
        /// Takes the first object of type T in the drawing; First throws if there is none.
        /// </summary>
        private static T Find<T>(Database db) => DrawingFile.Contents(db).OfType<T>().First();

        /// <summary>Builds and saves the report, and gives the cells of its table body's rows.</summary>
        private static List<string[]> Report<T>(Type controller, Func<object, IEnumerable<T>> rows, object data) where T : IHTMLReportable
        {
            // Number formatting follows the thread's culture, and the invariant culture gives the
            // expected decimal points. The setting stays on this thread after the call.
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
            // The same rows delegate turns the object given as data into report rows.
            var builder = new CLReportBuilder<T>(controller) { CreateHeaders = () => Headers, GetReportData = rows };
            builder.CreateReport(data);
            // Saving must succeed, and the message it gives back is the saved file's path.
            Assert.True(builder.Save(out string message, out string path));
            Assert.Equal(path, message);
            var html = File.ReadAllText(path);
            File.Delete(path);
            Assert.Contains("<h1>Reporte de prueba</h1>", html);
            Assert.Contains("Camino: Ruta 5 &middot; Sector: Norte &middot; Desde Dm 1000 hasta Dm 1200 &middot; Marzo 2026", html);
            // Activator needs a public parameterless constructor, and the cast throws unless the
            // type is a CLReportController.
            Assert.Contains(((CLReportController)Activator.CreateInstance(controller)).TableHeader, html);
            // Cutting at <tbody> keeps header rows out of the result; without a <tbody>, IndexOf
            // gives -1 and Substring throws.
            var body = html.Substring(html.IndexOf("<tbody>"));
            // The non-greedy patterns take each row and then each cell, and <td[^>]*> also accepts
            // cells with attributes.
            return Regex.Matches(body, "<tr>(.*?)</tr>").Cast<Match>()
                .Select(r => Regex.Matches(r.Groups[1].Value, "<td[^>]*>(.*?)</td>").Cast<Match>().Select(c => c.Groups[1].Value).ToArray()).ToList();
        }

        [Fact]
        public void SlopeElementReport_ListsTheProfilesTangentsVerticesAndCurves()
        {
            var profile = Find<Profile>(Host.Open(Host.Example("reports.txt")));
            var rows = Report(typeof(SlopeElementsController), data => CivilUtils.GetSlopeElementRows(data as Profile), profile);
            // PC1 and FC1 lie 20 on either side of vertex V-1 at 100, which matches the curve
            // length of 40. The PC elevation 101.600 is 100 + 2% times 80.
            Assert.Equal(new[]
            {
                "INICIO||0.000||||||100.000",
                "||||||2.000|100.020|",
                "|PC1|80.000||||||101.600",
                "V-1||100.000|40.000|10.000||||102.000",
                "|FC1|120.000||||||101.600",
                "||||||-2.000|100.020|",
                "FIN||200.000||||||100.000",
            }, rows.Select(r => string.Join("|", r)));
        }

        [Fact]
        public void RectasCurvasReport_ListsEachVertexOfTheTangentPolygon()
        {
            var alignment = Find<Alignment>(Host.Open(Host.Example("reports.txt")));
            var rows = Report(typeof(RectasCurvasController), data => CivilUtils.GetRectaCurvaRows(data as Alignment), alignment);
            // The 78.540 arcs equal a quarter circle of radius 50, or pi times 50 over 2. The last
            // column adds up the tangent lengths of the third column: 150, then 350, then 500.
            Assert.Equal(new[]
            {
                "V0||||||||0.000|",
                "V1|300.000|150.000|50.000|0.000|50.000|78.540|100.000|150.000|",
                "V2|100.000|200.000|50.000|0.000|50.000|78.540|100.000|350.000|",
                "V3||150.000|||||100.000|500.000|",
            }, rows.Select(r => string.Join("|", r)));
        }

        [Fact]
        public void EarthCubicationReport_GivesCutAndFillVolumesByAverageEndAreas()
        {
            var db = Host.Open(Host.Example("reports.txt"));
            var group = new EntityNameItem { Entity = Find<SampleLineGroup>(db), Name = "Muestreo" };
            // The data is an object array of sample line group, alignment and the string Tierra,
            // which the lambda unpacks by position.
            var rows = Report(typeof(EarthCubicationController),
                data => CivilUtils.GetEarthCubicationRows(((object[])data)[0] as EntityNameItem, ((object[])data)[1] as Alignment, ((object[])data)[2] as string),
                new object[] { group, Find<Alignment>(db), "Tierra" });
            // Each volume is the mean of two end areas times the distance, and the next column
            // adds them up. For example, (10 + 20) / 2 times 20 gives 300, and (20 + 0) / 2 times
            // 20 gives 200, for a total of 500.
            Assert.Equal(new[]
            {
                "0.000|0.000|10.000|0.000|0.000|0.000|0.000|0.000",
                "20.000|20.000|20.000|300.000|300.000|5.000|50.000|50.000",
                "40.000|20.000|0.000|200.000|500.000|15.000|200.000|250.000",
            }, rows.Select(r => string.Join("|", r)));
        }

        [Fact]
        public void GetProperties_WalksEachValueIntoAnObjectUnderItsName()
        {
            var line = new Line(new Point3d(1, 2, 3), new Point3d(4, 6, 3)) { Layer = "Muros" };
            var json = CommandUtils.GetProperties(null, line);
            Assert.Equal("Muros", (string)json["Layer"]);
            // The line from 1,2,3 to 4,6,3 spans 3 by 4, so its Length is 5.
            Assert.Equal(5.0, (double)json["Length"]);
            // A point value becomes a nested object, so EndPoint's X is read under its own key.
            Assert.Equal(4.0, (double)json["EndPoint"]["X"]);
        }

        [Fact]
        public void DEV_PRINT_REPORT_PrintsTheReportFolder()
        {
            var home = Host.NewFolder();
            // No drawing is opened, and the printed folder lies under the HOME that RunIn sets.
            var output = Host.RunIn(home, null, "DEV_PRINT_REPORT\n", "Rendarex.TelriTec.Reports.Core.dll");
            Assert.Contains(Path.Combine(home, "C3D Chile Reports R24_1"), output);
        }
    }
}
