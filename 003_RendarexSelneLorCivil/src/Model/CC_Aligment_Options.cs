using Autodesk.Civil.DatabaseServices;
using Rendarex.SelneLor.Model;
using Autodesk.AutoCAD.Geometry;
using Rendarex.SelneLor.Control;
using Rendarex.TelriTec.Properties;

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
	}
}
