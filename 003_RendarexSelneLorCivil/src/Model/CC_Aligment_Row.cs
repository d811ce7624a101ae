/*
 * One row of the alignment coordinate table, rendered through Data as seven strings in column
 * order. These are the start and end station labels, bearing or azimuth, distance, vertex station,
 * then Y and X. The constructor starts the station and distance fields at NaN so they print empty
 * unless ProcessAligment fills them. ProcessAligment sets Est, Pv, Distancia, Cuerda, ST and PI
 * and calls ExtractFromLineSegment for the direction text.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;
using System;
using System.Linq;
using System.Text;
using Rendarex.SelneLor.Control;
using Rendarex.SelneLor.Model;

namespace Rendarex.SelneLor.Civil.Model
{
    public class CC_Aligment_Row : BasicRow
    {
		#region Propiedades
		public StationType StartStation;
		public StationType EndStation;
		public double PI, Est, Pv, V, Cuerda, ST;

		public override Handle Handle => (Parent as Alignment).Handle;
		#endregion

		#region Constructores
		/// <summary>
		/// startStation becomes the vertex station V, and only the X and Y of startPoint are kept.
		/// </summary>
		public CC_Aligment_Row(Alignment axi, int numOfDecimals, bool isAzimuth, double startStation, Point3d startPoint)
		{
			Parent = axi;
			UseAzimuth = isAzimuth;
            Est = double.NaN;
            Pv = double.NaN;
			V = startStation;
			X = startPoint.X;
			Y = startPoint.Y;
			NumOfDecimals = numOfDecimals;
			Parent = axi;
			Azimut = string.Empty;
			Rumbo = string.Empty;
			Distancia = double.NaN;
			StartStation= StationType.PST;
			EndStation = StationType.PST;
		}
		#endregion

		#region Métodos
		/// <summary>
		/// Both bearing and azimuth are stored from the same direction angle of p0 to pn, so Data
		/// can pick one by UseAzimuth.
		/// </summary>
		internal void ExtractFromLineSegment(Point2d p0, Point2d pn)
		{
			var lineSegment = new LineSegment2d(p0, pn);
			var angle = lineSegment.Direction.Angle;
            Rumbo = AcadUnitConvertor.GetRumbo(angle);
            Azimut = AcadUnitConvertor.GetAzimut(angle);
		}
		private string FormatStation(StationType stationTp, double station)
		{			
			if (double.IsNaN(station)) return string.Empty;
			// Example: station 1234.567 gives sta 1.234567, a kilometre part of 1 and a remainder
			// of 234.567 formatted with NumOfDecimals, printed after the station type as PC=1+….
			double sta = station / 1000;
			return $@"{stationTp}={Math.Truncate(sta)}+{StringUtility.FormatNumber((station / 1000 - (int)sta) * 1000, NumOfDecimals)}";
		}

		#endregion

		public override string[] Data
		{
			get
			{
				string dist;
				string v = FormatStation(EndStation, V);
				// A zero distance prints empty, and a row with no chord prints its plain length
				// (empty if negative). A curve prints three lines (length, Lc chord, ST
				// subtangent) and adds its PI station under the vertex.
				if (Distancia == 0)
					dist = string.Empty;
				else if (double.IsNaN(Cuerda))
				{
					dist = StringUtility.FormatNumber(Distancia, NumOfDecimals);
					if (Distancia <= 0)
						dist = string.Empty;
				}
				else
				{
					var sb = new StringBuilder();
					sb.Append(StringUtility.FormatNumber(Distancia, NumOfDecimals));
					sb.Append("\nLc = ");
					sb.Append(StringUtility.FormatNumber(Cuerda, NumOfDecimals));
					sb.Append("\nST = ");
					sb.Append(StringUtility.FormatNumber(ST, NumOfDecimals));
					dist = sb.ToString();
					if (PI != 0)
						v += "\n" + FormatStation(StationType.PI, PI);
				}
				// The order must match the seven columns of Table_CC_Aligment: EST, PV, direction,
				// distance, vertex, Y, X.
				return new string[] {
					FormatStation(StartStation, Est),
					FormatStation(EndStation, Pv),
					UseAzimuth ? Azimut : Rumbo,
					dist,v,
					StringUtility.FormatNumber(Y, NumOfDecimals),
					StringUtility.FormatNumber(X, NumOfDecimals)};
                
			}
		}

		public override string ToString()
		{
			// Data is rebuilt on each access, so this line formats the row seven times.
			return $"EST:{Data[0]} PV: {Data[1]} {(UseAzimuth ? "Azimut" : "Rumbo")}: {Data[2]} D:{Data[3]} V:{Data[4]} Y:{Data[5]} X:{Data[6]}";
		}
    }
}
