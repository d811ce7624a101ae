/*
 * Runs the section commands of Civilsections.dll in the host on examples/sections.txt, answering
 * picks, dialogs and file prompts through a script. It checks either the files written or the
 * objects that the trailing LIST prints. NewFile gives a path in a new folder and writes it only
 * when lines are given, so export tests get a path with no file behind it yet. Section 310 stands
 * at chainage 20 and 311 at chainage 40 on alignment 300, as the first export shows.
 */
using System.IO;
using System.Linq;
using Xunit;

namespace Civil.Tests
{
    /// <summary>022's commands on examples/sections.txt: alignment 300, its profile, sections 310 and 311, line 320.</summary>
    public class SectionsTests
    {
        private const string Plugin = "Civilsections.dll";
        /// <summary>
        /// This is the text that the failing sample-line step prints; several tests expect it in
        /// the output.
        /// </summary>
        private const string NoCom = "The method or operation is not implemented.";

        /// <summary>
        /// The appended LIST lets Host.Listed read the drawing as the script left it.
        /// </summary>
        private static string Run(string script) => Host.Run(Host.Example("sections.txt"), script + "LIST\n", Plugin);

        private static string NewFile(string name, params string[] lines)
        {
            var path = Path.Combine(Host.NewFolder(), name);
            if (lines.Length > 0) File.WriteAllLines(path, lines);
            return path;
        }

        [Fact]
        public void ExportSection2Chainage_WritesEachSectionsPoints()
        {
            var file = NewFile("chainage.txt");
            Run("ExportSection2Chainage\n310 311 320\n!file " + file + "\n");
            // Each section gives a chainage line followed by its offset and elevation pairs, with
            // three decimals and two spaces between them.
            Assert.Equal(new[]
            {
                "chainage20", "-10.000  99.500", "-5.000  99.800", "0.000  100.000", "5.000  100.200", "10.000  100.400",
                "chainage40", "-8.000  100.100", "0.000  101.000", "8.000  101.500",
            }, File.ReadAllLines(file));
        }

        [Fact]
        public void Exportsec2xyzoffsta_WritesAxisAndSidePointsWithCoordinates()
        {
            var file = NewFile("xyz.txt");
            // The picked alignment is the drawing's second one.
            var drawing = Host.Drawing(new[] { "ALIGNMENT handle=290 name=Decoy start=0 vertices=0,0,0;0,500,0" }.Concat(File.ReadAllLines(Host.Example("sections.txt"))).ToArray());
            // The sections are picked as 311 then 310, and the file lists 0+40 first in that
            // order.
            var output = Host.Run(drawing, "Exportsec2xyzoffsta\n!click btnselALG\n300\n!set LSbox2 0\n!click btnSelSecs\n311 310\n!click okbtn\n!file " + file + "\n", Plugin);
            Assert.Contains("[Dialog: Sections to XYZ]", output);
            // Each row holds a number, X, Y, Z and then the station for the axis point, or L or R
            // for a side point. Y is 2000 minus the offset, so offset -8 gives 2008 on the left.
            Assert.Equal(new[]
            {
                "1,1040.000,2000.000,102.000,0+40.000", "2,1040.000,2008.000,100.100,L", "4,1040.000,1992.000,101.500,R",
                "5,1020.000,2000.000,101.000,0+20.000", "6,1020.000,2010.000,99.500,L", "7,1020.000,2005.000,99.800,L",
                "9,1020.000,1995.000,100.200,R", "10,1020.000,1990.000,100.400,R",
            }, File.ReadAllLines(file));
        }

        [Fact]
        public void CreateSectionFromFile_AddsPointsGroupAndSurfaceBuiltFromIt()
        {
            var file = NewFile("chainage.txt", "chainage20", "-10 99.5", "0 100", "10 100.4", "chainage40", "-8 100.1", "8 101.5");
            var output = Run("CreateSectionFromFile\n!file " + file + "\n300\n");
            var points = Host.Listed(output, "COGOPOINT");
            // Chainage 20 gives X 1020, and offset -10 gives Y 2010, the same layout as the XYZ
            // export.
            Assert.Equal(new[] { "1020,2010,99.5", "1020,2000,100", "1020,1990,100.4", "1040,2008,100.1", "1040,1992,101.5" }, points.Select(p => p.Get("at")));
            var group = Host.Listed(output, "POINTGROUP").Single();
            // The group's include text is Sampled By File followed directly by the alignment name,
            // Eje1.
            Assert.Equal("Sampled By FileEje1", group.Get("include"));
            Assert.Equal("1;2;3;4;5", group.Get("points"));
            var surface = Host.Listed(output, "TINSURFACE").Single();
            Assert.Equal("Sampled Surface Eje1", surface.Get("name"));
            // The surface takes its points from the new group, which it names by handle.
            Assert.Equal(group.Get("handle"), surface.Get("pointgroups"));
            // There is no COM here: the sample lines' step fails and is reported.
            Assert.Contains(NoCom, output);
        }

        [Fact]
        public void CreateSectionFromSTALR_AddsTheAlignmentsSampleLineGroup()
        {
            var file = NewFile("stalr.txt", "20,10,10", "40,12,8");
            var output = Run("CreateSectionFromSTALR\n!file " + file + "\n300\n");
            var group = Host.Listed(output, "SAMPLELINEGROUP").Single();
            // The name is SampleLineGroup for followed by the alignment name, with no space
            // between them.
            Assert.Equal("SampleLineGroup forEje1", group.Get("name"));
            Assert.Equal("300", group.Get("alignment"));
            Assert.Contains(NoCom, output);
        }

        [Fact]
        public void CancelledFileDialog_LeavesTheDrawingUnchanged()
        {
            // Running the empty script lists the untouched drawing, so the next run can be
            // compared with it.
            var before = Run("");
            var output = Run("CreateSectionFromFile\n*cancel*\nCreateSectionFromSTALR\n*cancel*\nExportSection2Chainage\n310\n*cancel*\n");
            // Cancelling each of the three file dialogs must leave the same LIST output.
            Assert.Equal(Host.Listed(before), Host.Listed(output));
            // All three command names must still be recognised.
            Assert.DoesNotContain("Unknown command", output);
        }
    }
}
