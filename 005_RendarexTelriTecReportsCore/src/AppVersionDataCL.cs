/*
 * Chile country, culture and product-name constants, built on the shared AUTOCAD_VERSION.
 */
namespace Rendarex.TelriTec.Reports.Core {
	public class AppVersionDataCL {
		public const string CK_INTIALS = "CL";
		public const string COUNTRY = "Chile";
		public const string CULTURE = "es-CL";
		/// <summary>
		/// Evaluates to "C3D Chile Reports R24_1".
		/// </summary>
		public const string PRODUCT_NAME = "C3D " + COUNTRY + " Reports " + AppVersionData.AUTOCAD_VERSION;
	}
}
