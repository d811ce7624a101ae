namespace Rendarex.TelriTec.Reports.Core {
	public class AppVersionData {
		/// <summary>
		/// Both country classes concatenate this into their PRODUCT_NAME constant.
		/// </summary>
		public const string AUTOCAD_VERSION = "R24_1";
		public const string COMPILE_YEAR = "2021";
		public const string FRAMEWORK_VERSION = "4.7";
		public const string APP_COPYRIGHT_FROM_YEAR = "2015";
		public const string APP_COPYRIGHT_TO_YEAR = "2021";
		public const string AUTODESK_COPYRIGHT_TO_YEAR = "2021";
	}
}
