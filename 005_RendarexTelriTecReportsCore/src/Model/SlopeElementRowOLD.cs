/*
 * Models one vertex of a vertical curves report and renders it as three HTML table rows: the curve
 * start point, the vertex, and the curve end point. All numeric fields start as NaN, so any value
 * left unset becomes an empty cell. Each row has nine cells, and the third cell spans two columns
 * so the three rows line up under the same headers.
 */
namespace Rendarex.TelriTec.Reports.Core.Model {
	using Controller.Reports.CL;
    using Rendarex.TelriTec.Reports.Core.Controller;

    /// <summary>
    /// Modelo de un renglón de un reporte de CURVAS VERTICALES,
    /// en este caso representa un VERTICE donde entra una curva y sale una curva
    /// Entrada: K cóncava
    /// Salida: K convexa
    /// </summary>
    public class SlopeElementRowOLD : IHTMLReportable {
		public string VertexName;
		/// <summary>
		/// PC and FC hold the labels of the start and end points of the curve, printed in the
		/// second column of their own rows.
		/// </summary>
		public string PC;
		public string FC;
		public double DistancePC;
		public double DistanceFC;
		public double DistanceTotal;
		public double CurveLength;
		public double ConvexK;
		public double ConcaveK;
		public double SlopePercent;
		public double SlopeLength;

		/// <summary>
		/// Printed in the last column of the PC, vertex and FC rows respectively.
		/// </summary>
		public double DimVertex, DimPC, DimFC;

		public SlopeElementRowOLD() {
			VertexName = string.Empty;
			this.PC = string.Empty;
			this.FC = string.Empty;
			this.DistancePC = double.NaN;
			this.DistanceTotal = double.NaN;
			this.DistanceFC = double.NaN;
			this.SlopePercent = double.NaN;
			this.SlopeLength = double.NaN;
			this.ConvexK = double.NaN;
			this.ConcaveK = double.NaN;
			this.CurveLength = double.NaN;
			this.DimPC = double.NaN;
			this.DimVertex = double.NaN;
			this.DimFC = double.NaN;
		}

        /// <summary>
        /// Genera el codigo HTML que se usa en las tablas de reporte
        /// </summary>
        /// <returns>Código HTML</returns>
		public string ToHTMLFormat() {
			// Each of the three rows is built into its own string and wrapped in <tr> only at the
			// end, in PC, vertex, FC order.
			string nameRow = "";
			string rowPC = "";
			string rowFC = "";
			string content = "";

			string classToUse = "tg-baqh-none-center";

			// add data
			rowPC += ReportUtils.AddTableData(rowPC, string.Empty, classToUse);
			rowPC += ReportUtils.AddTableData(rowPC, PC, classToUse);
			rowPC += ReportUtils.AddTableData(rowPC, ReportUtils.FormatDouble(DistancePC), classToUse, 2);
			rowPC += ReportUtils.AddTableData(rowPC, string.Empty, classToUse);
			rowPC += ReportUtils.AddTableData(rowPC, string.Empty, classToUse);
			rowPC += ReportUtils.AddTableData(rowPC, string.Empty, classToUse);
			rowPC += ReportUtils.AddTableData(rowPC, string.Empty, classToUse);
			rowPC += ReportUtils.AddTableData(rowPC, string.Empty, classToUse);
			rowPC += ReportUtils.AddTableData(rowPC, ReportUtils.FormatDouble(DimPC), classToUse);

			// The vertex row carries the curve data: total distance, curve length and both K
			// values, with its slope cells left empty.
			nameRow += ReportUtils.AddTableData(nameRow, VertexName, classToUse);
			nameRow += ReportUtils.AddTableData(nameRow, string.Empty, classToUse);
			nameRow += ReportUtils.AddTableData(nameRow, ReportUtils.FormatDouble(DistanceTotal), classToUse, 2);
			nameRow += ReportUtils.AddTableData(nameRow, ReportUtils.FormatDouble(CurveLength), classToUse);
			nameRow += ReportUtils.AddTableData(nameRow, ReportUtils.FormatDouble(ConvexK), classToUse);
			nameRow += ReportUtils.AddTableData(nameRow, ReportUtils.FormatDouble(ConcaveK), classToUse);
			nameRow += ReportUtils.AddTableData(nameRow, string.Empty, classToUse);
			nameRow += ReportUtils.AddTableData(nameRow, string.Empty, classToUse);
			nameRow += ReportUtils.AddTableData(nameRow, ReportUtils.FormatDouble(DimVertex), classToUse);

			// Slope percentage and slope length appear only on the FC row; the vertex and PC rows
			// leave those columns empty.
			rowFC += ReportUtils.AddTableData(rowFC, string.Empty, classToUse);
			rowFC += ReportUtils.AddTableData(rowFC, FC, classToUse);
			rowFC += ReportUtils.AddTableData(rowFC, ReportUtils.FormatDouble(DistanceFC), classToUse, 2);
			rowFC += ReportUtils.AddTableData(rowFC, string.Empty, classToUse);
			rowFC += ReportUtils.AddTableData(rowFC, string.Empty, classToUse);
			rowFC += ReportUtils.AddTableData(rowFC, string.Empty, classToUse);
			rowFC += ReportUtils.AddTableData(rowFC, ReportUtils.FormatDouble(SlopePercent), classToUse);
			rowFC += ReportUtils.AddTableData(rowFC, ReportUtils.FormatDouble(SlopeLength), classToUse);
			rowFC += ReportUtils.AddTableData(rowFC, ReportUtils.FormatDouble(DimFC), classToUse);

			// The rows are returned as one string with each <tr> on its own line, ready to be
			// appended to an existing report table.
			content += ReportUtils.AddTableRow(content, rowPC);
			content += ReportUtils.AddTableRow(content, nameRow);
			content += ReportUtils.AddTableRow(content, rowFC);

			return content;
		}

		public override string ToString() {
			return string.Format("{0}: {1:N2}", VertexName, DistanceTotal);
		}
	}
}
