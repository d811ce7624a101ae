/*
 * Checks how barrier settings are read back from an alignment's xdata and how ProcessBarriers
 * builds barriers, all on drawings loaded in this process. Host.Open makes each loaded database
 * the process-wide active document, and xUnit runs the tests of one named collection one at a
 * time. AlignmentOf turns a hex handle string into an alignment, and Row builds one settings row
 * for ProcessBarriers. The second test runs ProcessBarriers twice on examples/barriers.txt. It
 * then checks every entity carrying the barrier xdata marker, the listed solids and the settings
 * written back to the alignments.
 */
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Consulting.Civil3D.Barriers;
using Autodesk.Consulting.Civil3D.Barriers.Data;
using Xunit;

namespace Civil.Tests
{
    /// <summary>001's barrier settings and building, run in this process on examples/barriers.txt.</summary>
    [Collection("In-process drawing")]
    public class BarriersTests
    {
        /// <summary>
        /// The handle text is read as hexadecimal, so "300" names handle 0x300; the cast throws if
        /// the object found there is not an alignment.
        /// </summary>
        private static Alignment AlignmentOf(Database db, string handle) =>
            (Alignment)db.GetObjectId(false, new Handle(long.Parse(handle, NumberStyles.HexNumber)), 0).GetObject(OpenMode.ForRead);

        [Fact]
        public void GetBarrierData_GivesDefaultsOrTheStoredSettings()
        {
            // Alignment 300 carries no xdata. Alignment 301 carries ACC_BARRIERS xdata as label
            // and value string pairs, storing the name Old while the alignment itself is called
            // Renamed.
            var db = Host.Open(Host.Drawing(
                "REGAPPTABLERECORD name=ACC_BARRIERS",
                "ALIGNMENT handle=300 name=Plain vertices=0,0;10,0",
                "ALIGNMENT handle=301 name=Renamed vertices=0,0;10,0 xdata=\"1001:ACC_BARRIERS;1000:Align:;1000:Old;1000:IsBarrier:;1000:True;1000:Type:;1000:RailRight;" +
                "1000:Post:;1000:POST_W;1000:PostSpacing:;1000:4;1000:TerminalLead:;1000:T1;1000:TerminalTrail:;1000:T2;1000:Layer:;1000:L1\""));

            var plain = BarrierData.GetBarrierData(AlignmentOf(db, "300"));
            // With nothing stored the row has the alignment's own name, is not a barrier, is wire
            // rope with spacing 2.5, has empty post and terminals, and uses layer 0.
            Assert.Equal(("Plain", false, BarrierType.WireRope, "", 2.5, "", "", "0"),
                (plain.Alignment, plain.IsBarrier, plain.Type, plain.Post, plain.PostSpacing, plain.TerminalLead, plain.TerminalTrail, plain.Layer));

            var stored = BarrierData.GetBarrierData(AlignmentOf(db, "301"));
            // The name comes from the alignment, not from the stored Old, and the stored spacing
            // text 4 comes back as the number 4.0.
            Assert.Equal(("Renamed", true, BarrierType.RailRight, "POST_W", 4.0, "T1", "T2", "L1"),
                (stored.Alignment, stored.IsBarrier, stored.Type, stored.Post, stored.PostSpacing, stored.TerminalLead, stored.TerminalTrail, stored.Layer));
        }

        /// <summary>
        /// Gives both ends the same terminal block and puts every row on layer BARRERAS.
        /// </summary>
        private static Barrier Row(string alignment, bool isBarrier, BarrierType type, string post, double spacing, string terminal) =>
            new Barrier { Alignment = alignment, IsBarrier = isBarrier, Type = type, Post = post, PostSpacing = spacing, TerminalLead = terminal, TerminalTrail = terminal, Layer = "BARRERAS" };

        [Fact]
        public void ProcessBarriers_BuildsPostsWiresRailsAndTerminalsOnce()
        {
            // The terminal block is defined but not inserted, as after a rerun erased the earlier terminals.
            var db = Host.Open(Host.Drawing(File.ReadAllLines(Host.Example("barriers.txt")).Where(l => !l.Contains("handle=401")).ToArray()));
            // A1 is a wire-rope barrier with posts and terminals, A2 is a left rail with no post
            // and the <None> terminal, and A3 is not a barrier.
            var rows = new ObservableCollection<Barrier>
            {
                Row("A1", true, BarrierType.WireRope, "POST_W", 10, "TERM_A"),
                Row("A2", true, BarrierType.RailLeft, "", 20, "<None>"),
                Row("A3", false, BarrierType.WireRope, "POST_W", 10, "TERM_A"),
            };
            // This is set on the row that is not a barrier, so that the check at the end can show
            // its settings are stored all the same.
            rows[2].FlipProfile = true;
            BarrierData.ProcessBarriers(rows);
            // The second run must replace the first run's output, because the count checked below
            // is that of a single run.
            BarrierData.ProcessBarriers(rows);

            // These are the entities whose xdata for the barrier application holds the marker
            // string; entities without that xdata give null, which the == true test drops.
            var marked = DrawingFile.Contents(db).OfType<Entity>().Where(e => e.GetXDataForApplication(XData.XDataAppName)?.AsArray().Any(v => (v.Value as string) == XData.XDataValue) == true).ToList();
            Assert.All(marked, e => Assert.Equal("BARRERAS", e.Layer));
            var blocks = marked.OfType<BlockReference>().ToList();
            // Posts every 10 along A1, whose ground rises from 100 to 110; the terminals at its ends.
            Assert.Equal(Enumerable.Range(0, 11).Select(i => "POST_W@" + (i * 10) + ",0," + (100 + i)), blocks.Where(b => b.Name == "POST_W").Select(b => b.Name + "@" + DrawingRecord.FormatPoint(b.Position)));
            // There is one terminal at each end of A1, at grounds 100 and 110, and A2's <None>
            // terminal adds none.
            Assert.Equal(new[] { "0,0,100", "100,0,110" }, blocks.Where(b => b.Name == "TERM_A").Select(b => DrawingRecord.FormatPoint(b.Position)));
            // Four wires above A1's path, and one rail along A2.
            var solids = Host.Listed(db, "SOLID3D").Where(s => s.Get("xdata") != null).ToList();
            // A1's wires start 0.48, 0.56, 0.64 and 0.72 above ground 100, which puts them 0.08
            // apart; A2's rail starts at 0,50 on ground 100.
            Assert.Equal(new[] { "0,0,100.48", "0,0,100.56", "0,0,100.64", "0,0,100.72", "0,50,100" }, solids.Select(s => s.Get("path").Split(';')[0]));
            // Solid 0, the lowest wire, ends 0.48 above A1's final ground of 110, and solid 4, the
            // rail, ends at 60,50,106.
            Assert.Equal(new[] { "100,0,110.48", "60,50,106" }, solids.Where((s, i) => i == 0 || i == 4).Select(s => s.Get("path").Split(';').Last()));
            // The 18 marked entities are 11 posts, 2 terminals, 4 wires and 1 rail; A3 adds
            // nothing, and the rerun doubles nothing.
            Assert.Equal(11 + 2 + 5, marked.Count);
            // Nothing of the construction stays: no feature line, profile, path or alignment polyline.
            Assert.DoesNotContain(DrawingFile.Contents(db), o => o is FeatureLine || o is Circle || o is Polyline || o is Polyline3d);

            var stored = BarrierData.GetBarrierData(AlignmentOf(db, "300"));
            Assert.Equal((true, BarrierType.WireRope, "POST_W", 10.0, "TERM_A"), (stored.IsBarrier, stored.Type, stored.Post, stored.PostSpacing, stored.TerminalLead));
            // A3's alignment keeps IsBarrier false yet stores FlipProfile true.
            var unmarked = BarrierData.GetBarrierData(AlignmentOf(db, "302"));
            Assert.Equal((false, true), (unmarked.IsBarrier, unmarked.FlipProfile));
        }
    }
}
