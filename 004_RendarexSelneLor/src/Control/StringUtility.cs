/*
 * String extension helpers: one rejects a string holding any listed character, the other formats
 * numbers and pads values under 100 to three integer digits. FormatNumber first builds a
 * two-decimal fallback text, then formats with group separators and rebuilds small values from
 * their digit parts. Any exception is written to the active document's editor, and the fallback
 * text is returned.
 */
using Autodesk.AutoCAD.EditorInput;
using System.Linq;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using System;

using ai = System.Runtime.InteropServices.Marshal;

using AcRx = Autodesk.AutoCAD.Runtime;

using ApCre = Autodesk.AutoCAD.ApplicationServices.Core;
using Rendarex.SelneLor.Runtime;

namespace Rendarex.SelneLor.Control
{
    /// <summary>
    /// Funciones pertinentes para mejorar la gestión de strings.
    /// </summary>
    public static class StringUtility
    {
        /// <summary>
        /// Returns false at the first character found in charsNotSupported, and an empty string
        /// yields true.
        /// </summary>
        public static bool IsValid(this string str, char[] charsNotSupported)
        {
            var valid = true;
            foreach (var chr in str)
                if (charsNotSupported.Contains(chr)) { valid = false; break; }

            return valid;

        }


        public static string FormatNumber(this double num, int numOfDecimals)
        {
            // This is the fallback returned from the catch block, for example when int.Parse
            // overflows on an integer part beyond the int range.
            var ans = string.Format("{0:0.00}", num);
            if (double.IsNaN(num)) return string.Empty;
            try
            {
                string txtFormat = "{0:N" + (numOfDecimals < 0 ? "2" : numOfDecimals.ToString()) + "}";
                string txtFormatCmpo1 = "{0:D3}";
                string txtFormatCmpo2 = "{1:D" + (numOfDecimals < 0 ? "2" : numOfDecimals.ToString()) + "}";
                ans = string.Format(txtFormat, Math.Round(num, numOfDecimals));
                string strAns = "", intCmpo1, floatCmpo2;
                // The split assumes '.' as the decimal separator and ',' as the group separator.
                if (ans.Contains('.')) { var cmpo = ans.Split('.'); intCmpo1 = cmpo[0]; floatCmpo2 = cmpo[1]; }
                else { intCmpo1 = ans; floatCmpo2 = "0"; }
                var tmpAns = int.Parse(intCmpo1.Replace(",", ""));
                // Every negative value also takes this branch. For example, -1234.5 with 2
                // decimals formats as "-1,234.50"; the sign is stripped, the digits-only "1234"
                // passes D3 unchanged, and the result is "-1234.50".
                if (tmpAns < 100)
                {
                    if (intCmpo1.StartsWith("-")) { intCmpo1 = intCmpo1.Replace("-", ""); strAns = "-"; }
                    else strAns = string.Empty;
                    intCmpo1 = new string(intCmpo1.Where(x => "0123456789".Contains(x)).ToArray());
                    floatCmpo2 = new string(floatCmpo2.Where(x => "0123456789".Contains(x)).ToArray());
                    // Parsing the fraction as a number drops its leading zeros, so 2 decimals of
                    // 5.05 gives "005.05" only because D2 pads them back. Zero decimals give no
                    // fraction, as for values of 100 or more.
                    strAns += string.Format(txtFormatCmpo1 + (ans.Contains('.') ? "." + txtFormatCmpo2 : ""), long.Parse(intCmpo1), long.Parse(floatCmpo2));
                }
                else strAns = ans;
                return strAns;
            }
            catch (System.Exception e)
            {
                Editor ed = AcApp.DocumentManager.MdiActiveDocument.Editor;
                ed.WriteMessage("Error en formato. " + num + "\n" + e.Message);
                return ans;
            }
        }


    }
}
