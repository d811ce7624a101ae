using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Civil.DatabaseServices;
using Rendarex.SelneLor.Model;
using Autodesk.AutoCAD.Geometry;
using Rendarex.SelneLor.Control;

namespace Rendarex.SelneLor.Civil.Model
{
    public class CC_Aligment_Options : OptionsCC
    {
		#region Variables privadas

		#endregion

		#region Variables

		public Alignment Axi;

		/// <summary>
		/// Axi must be set before this is read. Length uses the options' decimal count.
		/// </summary>
		public string LengthFormatted => $"LONGITUD: {StringUtility.FormatNumber(Axi.Length, NumOfDecimals)} m";

		#endregion

		#region Métodos

		/// <summary>
		/// An alignment table picks no EST or PV point: the point is handed back as it is.
		/// </summary>
		public override Point3d ValidateEst(Point3d point3d) => point3d;

		public override Point3d ValidatePV(Point3d point3d) => point3d;

		/// <summary>
		/// The table's rows in station order: the start row, then one row per tangent and per curve,
		/// from its start station to its end station. A curve also gives its chord, its subtangent and
		/// its PI's station; a tangent has no chord.
		/// </summary>
		public List<CC_Aligment_Row> ProcessAligment()
		{
			var start = Axi.Entities.OfType<AlignmentCurve>().First().StartPoint;
			var rows = new List<CC_Aligment_Row>
			{
				new CC_Aligment_Row(Axi, NumOfDecimals, IsAzimuth, Axi.StartingStation, new Point3d(start.X, start.Y, 0)) { Cuerda = double.NaN }
			};
			var entities = Axi.Entities.OfType<AlignmentCurve>().ToList();
			for (int i = 0; i < entities.Count; i++)
			{
				var entity = entities[i];
				var row = new CC_Aligment_Row(Axi, NumOfDecimals, IsAzimuth, entity.EndStation, new Point3d(entity.EndPoint.X, entity.EndPoint.Y, 0))
				{
					Est = entity.StartStation,
					Pv = entity.EndStation,
					Distancia = entity.Length,
					Cuerda = double.NaN
				};
				row.ExtractFromLineSegment(entity.StartPoint, entity.EndPoint);
				if (entity is AlignmentArc arc)
				{
					row.StartStation = StationType.PC;
					row.EndStation = StationType.FC;
					row.Cuerda = arc.ChordLength;
					row.ST = arc.Radius * Math.Tan(arc.Delta / 2);
					row.PI = arc.StartStation + row.ST;
				}
				else
				{
					row.StartStation = i > 0 && entities[i - 1] is AlignmentArc ? StationType.FC : StationType.PST;
					row.EndStation = i + 1 < entities.Count && entities[i + 1] is AlignmentArc ? StationType.PC : StationType.PST;
				}
				rows.Add(row);
			}
			return rows;
		}

		#endregion
	}
}
