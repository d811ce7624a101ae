/*
 * Models one row of the fill elements report and renders it as an HTML table row. Static factories
 * fill only the fields that a row kind needs (start, end, slope, curve point, or vertex with or
 * without a curve) and leave the rest at the constructor's defaults. ToHTMLFormat then turns each
 * field into a cell through ReportUtils, where NaN prints as an empty cell.
 */
namespace Rendarex.TelriTec.Reports.Core.Model {
	using Controller.Reports.CL;
	using Rendarex.TelriTec.Reports.Core.Controller;

	/// <summary>
	/// Clase que modela un renglón de un tramo de una tangente o de una curva en un reporte
	/// de elementos de relleno
	/// </summary>
	public class SlopeElementRow : IHTMLReportable{
		/// <summary>
		/// Exactamente como se verá en el reporte
		/// </summary>
		public string VertexName;
		/// <summary>
		/// Curve point label such as "PC3" or "FC3", set by CurvePointRow.
		/// </summary>
		public string C;
		public double DistanceTotal;
		public double CurveLength;
		public double ConvexK;
		public double ConcaveK;
		public double SlopePercent;
		public double SlopeLength;
		public double Elevation;

		/// <summary>
		/// NaN defaults make every unset numeric cell render empty, since FormatDouble returns an
		/// empty string for NaN.
		/// </summary>
		public SlopeElementRow() {
			VertexName = string.Empty;
			C = string.Empty;
			this.DistanceTotal = double.NaN;
			this.CurveLength = double.NaN;
			this.ConvexK = double.NaN;
			this.ConcaveK = double.NaN;
			this.SlopePercent = double.NaN;
			this.SlopeLength = double.NaN;
			this.Elevation = double.NaN;
		}

		public static SlopeElementRow InitialRow(double elevation, double distance = 0.0) {
			return new SlopeElementRow() {
				VertexName = "INICIO",
				DistanceTotal = distance,
				Elevation = elevation
			};
		}

		public static SlopeElementRow LastRow(double elevation, double distance) {
			return new SlopeElementRow() {
				VertexName = "FIN",
				DistanceTotal = distance,
				Elevation = elevation
			};
		}

		public static SlopeElementRow SlopeRow(double slopePercent, double slopeLength) {
			return new SlopeElementRow() {
				SlopePercent = slopePercent,
				SlopeLength = slopeLength
			};
		}

		/// <summary>
		/// The label is "FC" plus the index when isEndOfCurve is true and "PC" plus the index
		/// otherwise. For example, index 3 with the default false gives "PC3".
		/// </summary>
		public static SlopeElementRow CurvePointRow(int cIndex, double distance, double elevation, bool isEndOfCurve = false) {
			return new SlopeElementRow() {
				C = string.Format("{0}C{1}", isEndOfCurve ? 'F' : 'P', cIndex),
				DistanceTotal = distance,
				Elevation = elevation
			};
		}

		/// <summary>
		/// K goes into ConvexK when isConvex is true and into ConcaveK otherwise; the other column
		/// stays NaN and shows blank.
		/// </summary>
		public static SlopeElementRow VertexCurveRow(int vIndex, double distance, double curveLength, double elevation, double K, bool isConvex = false) {
			SlopeElementRow row = new SlopeElementRow() {
				VertexName = string.Format("V-{0}", vIndex),
				DistanceTotal = distance,
				CurveLength = curveLength,
				Elevation = elevation
			};

			if(isConvex) {
				row.ConvexK = K;
			}
			else {
				row.ConcaveK = K;
			}

			return row;
		}

		/// <summary>
		/// Unlike VertexCurveRow, curve length and both K values are 0.0, so these cells print as
		/// "0.000" instead of being blank.
		/// </summary>
		public static SlopeElementRow VertexRow(int vIndex, double distance, double elevation) {
			return new SlopeElementRow() {
				VertexName = string.Format("V-{0}", vIndex),
				DistanceTotal = distance,
				CurveLength = 0.0,
				Elevation = elevation,
				ConcaveK = 0.0,
				ConvexK = 0.0
			};
		}

		/// <summary>
		/// Builds nine cells in report column order, and the distance cell spans two columns. The
		/// first argument of AddTableData is not read, so each call's cell is simply appended to
		/// res. With en-US culture, an Elevation of 1234.5 prints as "1,234.500".
		/// </summary>
		public string ToHTMLFormat() {
			string res = "";
			string tableRow = "";

			string classToUse = "tg-baqh-none-center";

			res += ReportUtils.AddTableData(res, VertexName, classToUse);
			res += ReportUtils.AddTableData(res, C, classToUse);
			res += ReportUtils.AddTableData(res, ReportUtils.FormatDouble(DistanceTotal), classToUse, 2);
			res += ReportUtils.AddTableData(res, ReportUtils.FormatDouble(CurveLength), classToUse);
			res += ReportUtils.AddTableData(res, ReportUtils.FormatDouble(ConvexK), classToUse);
			res += ReportUtils.AddTableData(res, ReportUtils.FormatDouble(ConcaveK), classToUse);
			res += ReportUtils.AddTableData(res, ReportUtils.FormatDouble(SlopePercent), classToUse);
			res += ReportUtils.AddTableData(res, ReportUtils.FormatDouble(SlopeLength), classToUse);
			res += ReportUtils.AddTableData(res, ReportUtils.FormatDouble(Elevation), classToUse);

			// No class name is passed, so the row is a plain <tr> ending in a newline.
			tableRow += ReportUtils.AddTableRow(tableRow, res);

			return tableRow;
		}

		public override string ToString() {
			return string.Format("{0}: {1:N2}", VertexName, DistanceTotal);
		}
	}
}
