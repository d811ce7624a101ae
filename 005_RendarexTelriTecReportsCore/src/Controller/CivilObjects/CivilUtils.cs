namespace Rendarex.TelriTec.Reports.Core.Controller.CivilObjects {
    using System;
    using System.Collections.Generic;
    using System.Linq;

    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.Geometry;
    using Autodesk.Civil.DatabaseServices;

    using Model;

    /// <summary>
    /// The rows of the CL reports, read from the Civil objects.
    /// </summary>
    public static class CivilUtils {
        /// <summary>
        /// INICIO, then by station: each tangent's slope, and each inner vertex as its PC, vertex and
        /// FC rows when it has a vertical curve or as a plain vertex row; FIN. Distances run from the
        /// profile's start.
        /// </summary>
        public static List<SlopeElementRow> GetSlopeElementRows(Profile profile) {
            var pvis = profile.PVIs;
            double start = pvis[0].Station;
            var rows = new List<SlopeElementRow> { SlopeElementRow.InitialRow(pvis[0].Elevation) };
            for(int i = 1; i < pvis.Count; i++) {
                new AlignmentLine(new Point2d(pvis[i - 1].Station, pvis[i - 1].Elevation), new Point2d(pvis[i].Station, pvis[i].Elevation))
                    .CalculateSlope(out double slopePercent, out double slopeLength);
                rows.Add(SlopeElementRow.SlopeRow(slopePercent, slopeLength));
                if(i == pvis.Count - 1) break;

                var v = pvis[i];
                if(v.CurveLength > 0) {
                    double pc = v.Station - v.CurveLength / 2, fc = v.Station + v.CurveLength / 2;
                    // The curve's ends lie on the two tangents and its centre point is the vertex.
                    new AlignmentArc(new Point2d(pc, profile.ElevationAt(pc)), new Point2d(v.Station, v.Elevation), new Point2d(fc, profile.ElevationAt(fc)), v.CurveLength)
                        .CalculateKFactor(out double k);
                    rows.Add(SlopeElementRow.CurvePointRow(i, pc - start, profile.ElevationAt(pc)));
                    rows.Add(SlopeElementRow.VertexCurveRow(i, v.Station - start, v.CurveLength, v.Elevation, Math.Abs(k), k > 0));
                    rows.Add(SlopeElementRow.CurvePointRow(i, fc - start, profile.ElevationAt(fc), true));
                }
                else rows.Add(SlopeElementRow.VertexRow(i, v.Station - start, v.Elevation));
            }
            var last = pvis[pvis.Count - 1];
            rows.Add(SlopeElementRow.LastRow(last.Elevation, last.Station - start));
            return rows;
        }

        /// <summary>
        /// One row per vertex of the alignment's tangent polygon: its start, each curve's PI and its
        /// end. The angle is the angle to the right between the tangents, in gradians; the straight is
        /// the tangent between the previous curve, or the start, and this vertex's curve, or the end.
        /// </summary>
        public static List<RectaCurvaRow> GetRectaCurvaRows(Alignment alignment) {
            var entities = alignment.Entities.OfType<AlignmentCurve>().ToList();
            var arcs = entities.OfType<AlignmentArc>().ToList();
            var vertices = new List<Point2d> { entities[0].StartPoint };
            vertices.AddRange(arcs.Select(arc => arc.PIPoint));
            vertices.Add(entities[entities.Count - 1].EndPoint);
            var straights = new List<double> { 0 };
            foreach(var entity in entities) {
                if(entity is AlignmentArc) straights.Add(0);
                else straights[straights.Count - 1] += entity.Length;
            }

            var rows = new List<RectaCurvaRow>();
            double total = 0;
            for(int i = 0; i < vertices.Count; i++) {
                double distance = i == 0 ? double.NaN : vertices[i - 1].GetDistanceTo(vertices[i]);
                total += i == 0 ? 0 : distance;
                var row = new RectaCurvaRow {
                    VertexName = "V" + i, Angle = double.NaN, Distance = distance, Radius = double.NaN, Clot = double.NaN, Tangent = double.NaN,
                    Desarrollo = double.NaN, Rectas = i == 0 ? double.NaN : straights[i - 1], DistanceTotal = total, OBS = string.Empty
                };
                if(i > 0 && i <= arcs.Count) {
                    var arc = arcs[i - 1];
                    double deflection = (new AlignmentLine(vertices[i], vertices[i + 1]).GetAngle() - new AlignmentLine(vertices[i - 1], vertices[i]).GetAngle() + 540) % 360 - 180;
                    row.Angle = Math.Abs(deflection).ToGradian(deflection < 0);
                    row.Radius = arc.Radius;
                    row.Clot = 0;
                    row.Tangent = arc.Radius * Math.Tan(arc.Delta / 2);
                    row.Desarrollo = arc.Length;
                }
                rows.Add(row);
            }
            return rows;
        }

        /// <summary>
        /// One row per sample line of the group, in station order: its distance from the alignment's
        /// start and from the previous line, and the material's cut and fill areas with their volumes
        /// by average end areas, partial and accumulated.
        /// </summary>
        public static List<EarthCubicationRow> GetEarthCubicationRows(EntityNameItem sampleLineGroup, Alignment alignment, string material) {
            var group = (SampleLineGroup)sampleLineGroup.Entity;
            var rows = new List<EarthCubicationRow>();
            EarthCubicationRow previous = null;
            double previousStation = 0;
            foreach(ObjectId id in group.GetSampleLineIds()) {
                var line = (SampleLine)id.GetObject(OpenMode.ForRead);
                var section = line.GetMaterialSection(material);
                double partial = previous == null ? 0 : line.Station - previousStation;
                var row = new EarthCubicationRow {
                    DistAcum = line.Station - alignment.StartingStation,
                    DistParcial = partial,
                    Cut = Registry(section?.CutArea ?? 0, previous?.Cut, partial),
                    Fill = Registry(section?.FillArea ?? 0, previous?.Fill, partial)
                };
                rows.Add(row);
                previous = row;
                previousStation = line.Station;
            }
            return rows;
        }

        private static EarthCubicationRegistry Registry(double area, EarthCubicationRegistry previous, double distance) {
            double volume = previous == null ? 0 : (previous.Surface + area) / 2 * distance;
            return new EarthCubicationRegistry { Surface = area, VolumeParcial = volume, VolumeTotal = (previous?.VolumeTotal ?? 0) + volume };
        }
    }
}
