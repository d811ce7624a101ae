/*
 * Holds command name strings as compile-time constants.
 */
namespace Rendarex.SelneLor.Runtime
{

	public static class CMD_Constants
	{
		public const string
			CMD_RETICULA = "RTUTM_CK",

			CMD_CCPOL_MEX = "CCMEX"; 
	}
}
