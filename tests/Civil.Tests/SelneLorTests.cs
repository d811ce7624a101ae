/*
 * Runs the grid and construction-table commands of Rendarex.SelneLor.dll in the host, and calls
 * its bearing and number formatters in this process. SelneLorCivilTests reuses AssertModelGrid,
 * CCScript and AssertConstructionTable, so changing them changes the checks for both plug-ins. The
 * paper-space test reads the default values that the prompts offer in angle brackets and the
 * midpoints of the horizontal mark strokes. The construction-table tests follow the CCMEX dialog
 * on parcel 200 from station 200,100.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.DatabaseServices;
using Rendarex.SelneLor.Control;
using Xunit;

namespace Civil.Tests
{
    /// <summary>004's commands: the coordinate grid and the construction table.</summary>
    public class SelneLorTests
    {
        public const string Plugin = "Rendarex.SelneLor.dll";

        /// <summary>Checks the model-space grid of corners (0,0) and (1000,500) at spacing 100 with N/E labels.</summary>
        internal static void AssertModelGrid(string output)
        {
            // The lines and labels come in the order that LIST prints them.
            var lines = Host.Listed(output, "LINE");
            var texts = Host.Listed(output, "DBTEXT").Select(t => t.Get("text")).ToList();
            // At spacing 100, 0 to 500 gives 6 lines along X, and 0 to 1000 gives 11 along Y.
            Assert.Equal(6 + 11, lines.Count);
            Assert.All(lines, l => Assert.Equal("C-Reticula-UTM", l.Get("layer")));
            // The top edge reaches the far corner, which shows the grid ends exactly at 1000,500.
            Assert.Contains(lines, l => l.Get("from") == "0,500,0" && l.Get("to") == "1000,500,0");
            Assert.Contains(lines, l => l.Get("from") == "1000,0,0" && l.Get("to") == "1000,500,0");
            // All 6 N labels come first and then the 11 E labels, each value shown with two
            // decimals.
            Assert.Equal(Enumerable.Range(0, 6).Select(i => "N= " + (i * 100).ToString("N2"))
                .Concat(Enumerable.Range(0, 11).Select(i => "E= " + (i * 100).ToString("N2"))), texts);
        }

        [Fact]
        public void RTUTM_CK_DrawsTheGridInModelSpace()
        {
            AssertModelGrid(Host.Run(null, "RTUTM_CK\n0,0\n1000,500\n100\nEste\nLIST\n", Plugin));
        }

        /// <summary>
        /// On the third run, the start 720 is 750 snapped down to a multiple of 90, 1710 comes
        /// likewise from 1750, and the mark size 0.9 is 90 times 0.05 times 0.2. The values 750 and
        /// 1750 are viewport 301's view center 1000,2000 less half its 500 view.
        /// </summary>
        [Fact]
        public void RTUTM_CK_DrawsPlusMarksInPaperSpaceFromTheViewportsView()
        {
            // Viewport 300 shows 6000 x 4000 on 240 x 160 paper (factor 0.04); 301 shows 500 x 500 on 100 x 100 (0.2).
            var drawing = Host.Drawing(File.ReadAllLines(Host.Example("parcel.txt")).Concat(new[]
                { "VIEWPORT handle=301 space=paper center=400,100 width=100 height=100 viewcenter=1000,2000 viewheight=500", "CURRENT space=paper" }).ToArray());
            // 301 once more at spacing 90: 100 / 18 rounds up to 6 cells, which would pass its edge, so 5 are drawn.
            var output = Host.Run(drawing, "RTUTM_CK\n300\n\n\n\n\nRTUTM_CK\n301\n\n\n\n\nRTUTM_CK\n301\n90\n\n\n\nLIST\n", Plugin);
            // Defaults: spacing a tenth of the view's width, start at its lower-left corner snapped to it, mark size spacing x 0.05 x factor.
            Assert.Equal(new[] { "600", "349200", "6279600", "1.2", "50", "750", "1750", "0.5", "50", "720", "1710", "0.9" },
                Regex.Matches(output, "<([0-9.]+)>").Cast<Match>().Select(m => m.Groups[1].Value));
            // A mark every spacing x factor on paper from the viewport's lower-left corner.
            var marks = Host.Listed(output, "LINE").Select(l => (From: DrawingRecord.ParsePoint(l.Get("from")), To: DrawingRecord.ParsePoint(l.Get("to"))))
                .Where(l => l.From.Y == l.To.Y).Select(l => Math.Round((l.From.X + l.To.X) / 2, 6) + "," + l.From.Y);
            // Spacing times factor gives the paper step: 600 times 0.04 is 24, 50 times 0.2 is 10,
            // and 90 times 0.2 is 18. Six marks 18 apart span 90, which stays inside the 100 wide
            // viewport.
            Assert.Equal(Grid(30, 20, 24, 11, 7).Concat(Grid(350, 50, 10, 11, 11)).Concat(Grid(350, 50, 18, 6, 6)), marks);
            // The first labels start at the lower-left defaults 6279600 and 349200, and the next X
            // label is one spacing of 600 further.
            Assert.Equal(new[] { "Y= 6,279,600.00", "X= 349,200.00", "X= 349,800.00" }, Host.Listed(output, "DBTEXT").Select(t => t.Get("text")).Take(3));
        }

        /// <summary>
        /// Rows run in the outer loop and columns in the inner one, so the order goes bottom row
        /// first, left to right, as the marks are listed.
        /// </summary>
        private static IEnumerable<string> Grid(double x, double y, double step, int columns, int rows) =>
            Enumerable.Range(0, rows).SelectMany(j => Enumerable.Range(0, columns).Select(i => (x + i * step) + "," + (y + j * step)));

        [Fact]
        public void Bearings_KeepTheirQuadrantNextToTheAxes()
        {
            // Angles from the X axis: one per quadrant, due north and south, then just before or after 90, 180 and 270.
            var cases = new[]
            {
                (30.0, " N 60°0'0.00'' E "), (120.0, " N 30°0'0.00'' W "), (200.0, " S 70°0'0.00'' W "), (300.0, " S 30°0'0.00'' E "),
                (90.0, " N 0°0'0.00''   "), (270.0, " S 0°0'0.00''   "),
                (89.5, " N 0°30'0.00'' E "), (90.5, " N 0°30'0.00'' W "), (180.5, " S 89°30'0.00'' W "), (270.5, " S 0°30'0.00'' E "),
                // 10.1 degrees, not exact in binary, is 10°6' and not 10°5'60''.
                (79.9, " N 10°6'0.00'' E "),
            };
            // The bearing is measured from north or south toward east or west. For example, 30
            // degrees from the X axis is 90 - 30 = 60 from north toward east. Due north and south
            // get three spaces in place of the side letter.
            Assert.Equal(cases.Select(c => c.Item2), cases.Select(c => c.Item1.ConvertToGeographicCoordinates()));
        }

        [Fact]
        public void FormatNumber_PadsValuesUnder100AndKeepsTheirSign()
        {
            // The whole part is padded to three digits after the sign, so -0.25 becomes -000.25,
            // while 150 needs no padding.
            Assert.Equal(new[] { "005.50", "-003.25", "-000.25", "150.00" }, new[] { 5.5, -3.25, -0.25, 150 }.Select(n => n.FormatNumber(2)));
        }

        /// <summary>
        /// This is the handle of the parcel polyline that CCScript picks.
        /// </summary>
        public const string Parcel = "200";

        /// <summary>The dialog's steps on examples/parcel.txt: EST at (200,100), PV the given point.</summary>
        public static string CCScript(string pv) =>
            "CCMEX\n!click btnSelPol\n" + Parcel + "\n!click btnSelEst\n200,100\n!click btnSelPV\n" + pv + "\n";

        internal static void AssertConstructionTable(string output)
        {
            var table = Host.Listed(output, "TABLE").Single();
            Assert.Equal("C-ANOT-CUADRO-CONST", table.Get("layer"));
            // The table stands at the 300,300 point that the script gives.
            Assert.Equal("300,300,0", table.Get("at"));
            var cells = table.Get("cells").Split('|');
            // Row 3 holds vertex 1 alone, and each following row is one side: from, to, azimuth,
            // distance, then the end vertex with its Y and X. Distances are padded to three
            // digits, as in 074.880.
            Assert.Equal(new[]
            {
                "0,0:CUADRO DE CONSTRUCCIÓN", "1,0:Lado", "1,2:Azimut", "1,3:Distancia", "1,4:VERTICES", "1,5:COORDENADAS",
                "2,0:EST.", "2,1:PV", "2,5:Y", "2,6:X",
                "3,4:1", "3,5:100.000", "3,6:200.000",
                "4,0:1", "4,1:2", "4,2:0°0'0.00''", "4,3:100.000", "4,4:2", "4,5:200.000", "4,6:200.000",
                // The arc side gives its arc length, not its chord of 70.711.
                "5,0:2", "5,1:3", "5,2:315°0'0.00''", "5,3:074.880", "5,4:3", "5,5:250.000", "5,6:150.000",
                "6,0:3", "6,1:4", "6,2:225°0'0.00''", "6,3:070.711", "6,4:4", "6,5:200.000", "6,6:100.000",
                "7,0:4", "7,1:5", "7,2:180°0'0.00''", "7,3:100.000", "7,4:5", "7,5:100.000", "7,6:100.000",
                "8,0:5", "8,1:1", "8,2:90°0'0.00''", "8,3:100.000", "8,4:1", "8,5:100.000", "8,6:200.000",
                "9,0:ÁREA: 13,008.888 m2",
            }, cells);
            var labels = Host.Listed(output, "DBTEXT");
            // Every vertex label goes on layer C-ANOT-CC-VERT.
            Assert.All(labels, l => Assert.Equal("C-ANOT-CC-VERT", l.Get("layer")));
            // Vertex 1 is the station and vertex 2 the PV at 200,200, and the labels continue
            // around the parcel from there.
            Assert.Equal(new[] { "1@200,100,0", "2@200,200,0", "3@150,250,0", "4@100,200,0", "5@100,100,0" },
                labels.Select(l => l.Get("text") + "@" + l.Get("at")));
        }

        [Fact]
        public void CCMEX_InsertsTheConstructionTableAndVertexLabels()
        {
            // Three decimals, azimuth option 1 and vertex labels turned on give the values that
            // AssertConstructionTable expects.
            var output = Host.Run(Host.Example("parcel.txt"), CCScript("200,200") +
                "!set fieldDecimal 3\n!set fieldRumAzi 1\n!set enableLabels 1\n!click btnInsCC\n300,300\n!click btnClose\nLIST\n", Plugin);
            AssertConstructionTable(output);
        }

        [Fact]
        public void CCMEX_PVNotNextToESTIsRefusedAndNothingIsInserted()
        {
            // PV 150,250 is vertex 3, not a neighbour of the station. The first message box is
            // closed, and inserting then reports the missing PV.
            var output = Host.Run(Host.Example("parcel.txt"), CCScript("150,250") + "!click OK\n!click btnInsCC\n!click OK\n!click btnClose\nLIST\n", Plugin);
            Assert.Contains("[MessageBox: El punto de extensión debe estar definido a uno de los dos lados de la estación inicial.]", output);
            Assert.Contains("[MessageBox: Punto visual faltante.]", output);
            Assert.Empty(Host.Listed(output, "TABLE"));
            Assert.Empty(Host.Listed(output, "DBTEXT"));
        }
    }
}
