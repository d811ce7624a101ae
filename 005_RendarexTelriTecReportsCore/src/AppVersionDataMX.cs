/*
 * Mexico counterpart of the Chile constants, with the same member names.
 */
namespace Rendarex.TelriTec.Reports.Core
{
	public class AppVersionDataMX
	{
		public const string CK_INTIALS = "MX";
		public const string COUNTRY = "México";
		public const string CULTURE = "es-Mx";
		/// <summary>
		/// Evaluates to "C3D México Reports R24_1".
		/// </summary>
		public const string PRODUCT_NAME = "C3D " + COUNTRY + " Reports " + AppVersionData.AUTOCAD_VERSION;
	}
}
