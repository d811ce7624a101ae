namespace Rendarex.TelriTec.Reports.Core.Controller {
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;

    using Model;

    /// <summary>
    /// A cross-section file read into the editor's entries: a station entry each, with its distances.
    /// </summary>
    public interface IVFParsable {
        void Parse();
        List<VFEntry> Content { get; }
    }

    /// <summary>
    /// The survey text: a first token, the station, the axis elevation, then pairs of elevation
    /// difference and distance, a negative distance being to the left.
    /// </summary>
    public class VFParser : IVFParsable {
        private readonly string path;
        public List<VFEntry> Content { get; private set; }

        public VFParser(string path) { this.path = path; }

        public void Parse() {
            Content = new List<VFEntry>();
            foreach(var line in File.ReadAllLines(path)) {
                var tokens = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if(tokens.Length < 3) continue;
                var values = tokens.Skip(1).Select(t => double.Parse(t, CultureInfo.InvariantCulture)).ToArray();
                var station = ReportUtils.CreateStation(values[0], values[1], 0, false, 0);
                Content.Add(station);
                for(int i = 2; i + 1 < values.Length; i += 2)
                    Content.Add(station.AddDistance(Math.Abs(values[i + 1]), values[i + 1] < 0, values[i]));
            }
        }
    }

    /// <summary>
    /// The editor's own file: "station, offset, elevation" a line. The first line of a station makes
    /// its entry; the others hang from it with the elevation difference to it.
    /// </summary>
    public class CSVVFParser : IVFParsable {
        private readonly string path;
        public List<VFEntry> Content { get; private set; }

        public CSVVFParser(string path) { this.path = path; }

        public void Parse() {
            Content = new List<VFEntry>();
            VFEntry station = null;
            foreach(var line in File.ReadAllLines(path).Where(l => l.Trim().Length > 0)) {
                var values = line.Split(',').Select(t => double.Parse(t.Trim(), CultureInfo.InvariantCulture)).ToArray();
                double st = values[0], offset = values[1], elevation = values[2];
                if(station == null || station.Station != st) {
                    station = ReportUtils.CreateStation(st, elevation, Math.Abs(offset), offset < 0, 0);
                    Content.Add(station);
                }
                else Content.Add(station.AddDistance(Math.Abs(offset), offset < 0, elevation - station.Elevation));
            }
        }
    }
}
