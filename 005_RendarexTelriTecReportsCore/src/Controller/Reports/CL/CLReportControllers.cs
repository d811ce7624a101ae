/*
 * Sets the contract for the CL reports. Each row type renders itself as HTML, and each controller
 * names the template file it fills and gives its table's fixed header row, for the slope elements,
 * straights and curves, and earthwork reports.
 */
namespace Rendarex.TelriTec.Reports.Core.Controller.Reports.CL {
    /// <summary>
    /// A report row that writes itself as an HTML table row.
    /// </summary>
    public interface IHTMLReportable {
        /// <summary>
        /// CLReportBuilder joins these strings, with no separator, into the table body in the order
        /// the rows arrive.
        /// </summary>
        string ToHTMLFormat();
    }

    /// <summary>
    /// A CL report: the template it fills and its table's header row.
    /// </summary>
    public abstract class CLReportController {
        public abstract string TemplateName { get; }
        public abstract string TableHeader { get; }
    }

    public class SlopeElementsController : CLReportController {
        public override string TemplateName => "SlopeElementsView.html";
        /// <summary>
        /// The Distancia heading spans two columns, so this table is ten columns wide.
        /// </summary>
        public override string TableHeader =>
            "<tr><th>Vértice</th><th>C</th><th colspan=\"2\">Distancia</th><th>Long. curva</th><th>K convexa</th>" +
            "<th>K cóncava</th><th>Pendiente %</th><th>Long. pendiente</th><th>Cota</th></tr>";
    }

    public class RectasCurvasController : CLReportController {
        public override string TemplateName => "RectasCurvasView.html";
        public override string TableHeader =>
            "<tr><th>Vértice</th><th>Ángulo (g)</th><th>Distancia</th><th>Radio</th><th>Clotoide</th><th>Tangente</th>" +
            "<th>Desarrollo</th><th>Rectas</th><th>Dist. acumulada</th><th>Obs.</th></tr>";
    }

    public class EarthCubicationController : CLReportController {
        public override string TemplateName => "EarthCubicationView.html";
        /// <summary>
        /// Both Dist. parcial and Relleno: superficie span two columns, so eight headings cover ten
        /// columns.
        /// </summary>
        public override string TableHeader =>
            "<tr><th>Dist. acumulada</th><th colspan=\"2\">Dist. parcial</th><th>Corte: superficie</th><th>Corte: vol. parcial</th>" +
            "<th>Corte: vol. total</th><th colspan=\"2\">Relleno: superficie</th><th>Relleno: vol. parcial</th><th>Relleno: vol. total</th></tr>";
    }
}
