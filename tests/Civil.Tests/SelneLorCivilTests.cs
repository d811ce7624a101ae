/*
 * Runs the commands of Rendarex.SelneLor.Civil.dll in the host and checks the drawing through
 * LIST. The grid and the construction table reuse SelneLorTests' checks and script, so this
 * plug-in must draw the same result as Rendarex.SelneLor.dll. The alignment geometry table is
 * checked cell by cell, and the last test shows that inserting with no alignment picked leaves the
 * host running.
 */
using System.Linq;
using Xunit;

namespace Civil.Tests
{
    /// <summary>003's commands: 004's grid and construction table through the Civil plug-in, and the alignment table.</summary>
    public class SelneLorCivilTests
    {
        private const string Plugin = "Rendarex.SelneLor.Civil.dll";

        [Fact]
        public void RTUTM_DrawsTheGrid()
        {
            // The answers give corners 0,0 and 1000,500, spacing 100 and orientation Este, the
            // same as RTUTM_CK.
            SelneLorTests.AssertModelGrid(Host.Run(null, "RTUTM\n0,0\n1000,500\n100\nEste\nLIST\n", Plugin));
        }

        [Fact]
        public void CCMEX_InsertsTheConstructionTable()
        {
            SelneLorTests.AssertConstructionTable(Host.Run(Host.Example("parcel.txt"), SelneLorTests.CCScript("200,200") +
                "!set fieldDecimal 3\n!set fieldRumAzi 1\n!set enableLabels 1\n!click btnInsCC\n300,300\n!click btnClose\nLIST\n", Plugin));
        }

        [Fact]
        public void CCALIMEX_InsertsTheAlignmentsGeometryTable()
        {
            // The script picks alignment 300, sets three decimals, azimuth option 1 and text size
            // 2, and inserts the table at 400,400.
            var output = Host.Run(Host.Example("reports.txt"),
                "CCALIMEX\n!click btn_selPolyline\n300\n!set fieldDecimalPoint 3\n!set listRumboAzi 1\n!set fieldTextSize 2\n!click btn_InsertarCuadro\n400,400\n!click btn_Close\nLIST\n", Plugin);
            var table = Host.Listed(output, "TABLE").Single();
            Assert.Equal("C-ANOT-CUADRO-CONST", table.Get("layer"));
            // The title and length cells sit at 0,0 and 9,0, the first and last ranges listed.
            Assert.Equal("0,0,0,6;1,0,1,1;1,5,1,6;1,2,2,2;1,3,2,3;1,4,2,4;9,0,9,6", table.Get("merged"));
            // Stations start at 1+000: the PC is at 1+000 + 100 = 1+100 and the FC at 1+100 +
            // 78.540 = 1+178.540. The total of 457.080 is three tangents of 100 plus two arcs of
            // 78.540.
            Assert.Equal(new[]
            {
                "0,0:TABLA DE ELEMENTOS GEOMÉTRICOS", "1,0:Lado", "1,2:Azimut", "1,3:Distancia", "1,4:VERTICES", "1,5:COORDENADAS",
                "2,0:EST.", "2,1:PV", "2,5:Y", "2,6:X",
                "3,4:PST=1+000.000", "3,5:000.000", "3,6:000.000",
                "4,0:PST=1+000.000", "4,1:PC=1+100.000", "4,2:90°0'0.00''", "4,3:100.000", "4,4:PC=1+100.000", "4,5:000.000", "4,6:100.000",
                "5,0:PC=1+100.000", "5,1:FC=1+178.540", "5,2:45°0'0.00''", "5,3:078.540\\nLc = 070.711\\nST = 050.000",
                "5,4:FC=1+178.540\\nPI=1+150.000", "5,5:050.000", "5,6:150.000",
                "6,0:FC=1+178.540", "6,1:PC=1+278.540", "6,2:0°0'0.00''", "6,3:100.000", "6,4:PC=1+278.540", "6,5:150.000", "6,6:150.000",
                "7,0:PC=1+278.540", "7,1:FC=1+357.080", "7,2:45°0'0.00''", "7,3:078.540\\nLc = 070.711\\nST = 050.000",
                "7,4:FC=1+357.080\\nPI=1+328.540", "7,5:200.000", "7,6:200.000",
                "8,0:FC=1+357.080", "8,1:PST=1+457.080", "8,2:90°0'0.00''", "8,3:100.000", "8,4:PST=1+457.080", "8,5:200.000", "8,6:300.000",
                "9,0:LONGITUD: 457.080 m",
            }, table.Get("cells").Split('|'));
        }

        [Fact]
        public void CCALIMEX_WithNoAlignmentInsertsNothingAndTheHostGoesOn()
        {
            // The insert is clicked with no alignment picked, and RTUTM then runs in the same
            // session.
            var output = Host.Run(Host.Example("reports.txt"), "CCALIMEX\n!click btn_InsertarCuadro\n400,400\n!click btn_Close\nRTUTM\n0,0\n1000,500\n100\nEste\nLIST\n", Plugin);
            Assert.Empty(Host.Listed(output, "TABLE"));
            // The 17 lines are the grid alone, 6 running along X and 11 along Y, so no table was
            // added.
            Assert.Equal(17, Host.Listed(output, "LINE").Count);
        }
    }
}
