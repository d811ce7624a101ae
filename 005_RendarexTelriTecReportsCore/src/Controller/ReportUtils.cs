namespace Rendarex.TelriTec.Reports.Core.Controller {
    using System;
    using System.Diagnostics;
    using System.Text;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Controls;
    using System.Linq;

    using Autodesk.AutoCAD.EditorInput;
    using Autodesk.AutoCAD.Geometry;
    using Autodesk.Civil.DatabaseServices;
    using Autodesk.AECC.Interop.Land;

    using MahApps.Metro.Controls;
	using MahApps.Metro.Controls.Dialogs;

	using Rendarex.TelriTec.Reports.Core.Assets;
	using Model;
    using Rendarex.TelriTec.Reports.Core.Controller.Reports.CL;

    public static class ReportUtils {

        #region Civil3D Utils
        /// <summary>
        /// Calcula la pendiente de un tramo dado
        /// </summary>
        /// <param name="alignment">Tramo al que se le calcula la pendiente</param>
        /// <param name="slopePercent">Pendiente como porcentaje</param>
        /// <param name="slopeLength">Longitud del tramo</param>
        public static void CalculateSlope(this AlignmentLine alignment, out double slopePercent, out double slopeLength) {
            // Rise over run, multiplied by 100. A vertical segment (equal X values) divides by
            // zero and gives Infinity or NaN. slopeLength is the straight-line distance, not the
            // horizontal run.
            slopePercent = (alignment.EndPoint.Y - alignment.StartPoint.Y) / (alignment.EndPoint.X - alignment.StartPoint.X);
            slopePercent *= 100.0;
            slopeLength = alignment.StartPoint.GetDistanceTo(alignment.EndPoint);
        }

        /// <summary>
        /// Calcula el factor k dado un arco (Parabólico).
        /// </summary>
        /// <param name="alignment">Arco</param>
        /// <param name="k">Factor k</param>
        public static void CalculateKFactor(this AlignmentArc alignment, out double k) {
            // Both grades are taken from the center point to the arc ends. The resulting K is
            // length divided by (g1 - g2) in percent. For example, with a length of 100, g1 = 2
            // and g2 = -1, K = 33.33. Equal grades divide by zero.
            double grad_pend_g1 = (alignment.CenterPoint.Y - alignment.StartPoint.Y) / (alignment.CenterPoint.X - alignment.StartPoint.X);
            double grad_pend_g2 = (alignment.EndPoint.Y - alignment.CenterPoint.Y) / (alignment.EndPoint.X - alignment.CenterPoint.X);

            grad_pend_g1 *= 100.0;
            grad_pend_g2 *= 100.0;

            double deltaGrad = grad_pend_g1 - grad_pend_g2;

            k = alignment.Length / deltaGrad;
        }

        public static double GetAngle(this AlignmentCurve alignment) {
            Point2d ipStart = alignment.StartPoint;
            Point2d ipEnd = alignment.EndPoint;

            // Obtenemos la diferencia entre ambos puntos (un vector)
            var diffPoints = ipStart.GetVectorTo(ipEnd);
            double slopeRad = diffPoints.Angle;
            // Converts radians to degrees, in the range [0, 360).
            double slopeAngle = 180.0 / Math.PI * slopeRad;

            return slopeAngle;
        }

        public static double ToGradian(this double angle, bool condition) {
            // 180 ∓ angle in degrees, scaled by 10/9 to gradians. For example, with condition true
            // and an angle of 90, the result is 100.
            double res = condition ? (180.0 - angle) * (10.0 / 9.0) : (180.0 + angle) * (10.0 / 9.0);
            return res;
        }
        #endregion

        #region PresentacionReporte Utils
        /// <summary>
        /// Splits the station into km+mmm.mmm. For example, 12345.678 gives "12+345.678". NaN gives
        /// an empty string.
        /// </summary>
        public static string FormatStation(this double station) {
            if(double.IsNaN(station)) return string.Empty;
            
            double km = station / 1000.0;
            double ent = Math.Truncate(km);
            // Subtracts the truncated kilometres and scales the remainder back to metres.
            double m = (station / 1000.0 - (int)km) * 1000.0;
            return string.Format("{0}+{1}", ent, m.ToString("000.000"));
        }

        public static string FormatStation(this string station) {
            double val;

            if(double.TryParse(station, out val)) return FormatStation(val);
            // Text that cannot be parsed becomes station 0, "0+000.000", not an empty string.
            return FormatStation(0.0);
        }

        public static string FormatDouble(this double value) {
            if(double.IsNaN(value)) return string.Empty;
            // Three decimals with group separators, using the current culture. NaN gives an empty
            // cell.
            return string.Format("{0:N3}", value);
        }

        /// <summary>
        /// Produces the dialog filter "Name (*.A;*.B)|*.A;*.B". An empty array yields "Name ()|".
        /// </summary>
        public static string FormatFileFilter(this string[] extFilter, string catName) {
            StringBuilder sb = new StringBuilder();
            sb.Append(catName);
            sb.Append(" (");
            for(int i = 0; i<extFilter.Length; i++) {
                sb.Append("*.");
                sb.Append(extFilter[i].ToUpper());
                if(i < extFilter.Length - 1) sb.Append(";");
            }
            sb.Append(")|");
            for(int i = 0; i < extFilter.Length; i++) {
                sb.Append("*.");
                sb.Append(extFilter[i].ToUpper());
                if(i < extFilter.Length - 1) sb.Append(";");
            }
            return sb.ToString();
        }

        /// <summary>
        /// The html argument only allows extension-call syntax. The result holds just the new row,
        /// so the caller has to append it.
        /// </summary>
        public static string AddTableRow(this string html, string content, string className = "") {
            if(className.Length > 0) return string.Format("<tr class=\"{0}\">{1}</tr>\n", className, content);
            return string.Format("<tr>{0}</tr>\n", content);
        }

        public static string AddTableData(this string html, string content, string className = "", int colspan = 0) {
            string insert = string.Empty;

            if(className.Length > 0) insert += string.Format(" class=\"{0}\"", className);
            if(colspan > 0) insert+= string.Format(" colspan=\"{0}\"", colspan);

            return string.Format("<td{0}>{1}</td>", insert, content);
        }
        #endregion

        #region MISC
        public static VFEntry CreateStation(double station, double elevation, double distance, bool isLeft, double desnivel) {
            return new VFEntry() {
                ElevationVisibility = Visibility.Visible,
                StationVisibility = Visibility.Visible,
                Station = station,
                LeftOrientation = isLeft,
                Desnivel = desnivel,
                Distance = distance,
                Elevation = elevation
            };
        }

        /// <summary>
        /// A child entry with no station or elevation, and both are collapsed in the UI.
        /// </summary>
        public static VFEntry AddDistance(this VFEntry entry, double distance, bool isLeft, double desnivel) {
            return new VFEntry() {
                Parent = entry,
                ElevationVisibility = Visibility.Collapsed,
                StationVisibility = Visibility.Collapsed,
                LeftOrientation = isLeft,
                Desnivel = desnivel,
                Distance = distance
            };
        }

        /// <summary>
        /// Añade un renglón de reporte a una tabla existente de reporte (en HTML) para los elementos de relleno
        /// </summary>
        /// <param name="html">Tabla de reporte existente creada previamente por el controlador</param>
        /// <param name="row">Modelo de datos en forma de renglón con los datos de relleno a incluir</param>
        /// <returns>La tabla con el renglón añadido</returns>
        public static string AddSlopeElementRow(this string html, SlopeElementRow row) {
            // Strings are immutable, so the table with the row is handed back to the caller.
            return html + row.ToHTMLFormat();
        }

        /// <summary>
        /// Muestra el resultado de la generación del reporte
        /// </summary>
        /// <param name="window">Ventana principal del plugin</param>
        /// <param name="reportResult">Resultado de la generación del reporte</param>
        /// <param name="reportMessage">Mensaje de resultado</param>
        /// <param name="pathToHtmlFile">Path del reporte</param>
        /// <returns>Tarea asíncrona</returns>
        public static async Task ShowReportResult(this MetroWindow window, bool reportResult, string reportMessage, string pathToHtmlFile) {
            // verificamos el tipo de resultado
            if(reportResult) {
                reportMessage = string.Format(Strings.ASK_OPEN_REPORT, reportMessage);
                MessageDialogResult res = await window.ShowMessageAsync(Strings.TITLE_REPORT, reportMessage, MessageDialogStyle.AffirmativeAndNegative);
                // Opens the report with the shell's default handler only when the user confirms.
                if(res == MessageDialogResult.Affirmative) Process.Start(pathToHtmlFile);
            }
            else if(reportMessage != "") await window.ShowMessageAsync(Strings.TITLE_REPORT, reportMessage);
        }
        #endregion
    }
}
