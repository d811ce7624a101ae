/*
 * Declares two enums: UTM grid drawing styles with explicit integer values 0 to 3, and resource
 * regions.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

using Rendarex.SelneLor.Control;

namespace Rendarex.SelneLor.Model
{
	public enum GridStyleUTM
	{
		Point = 0, Lines = 1, Cross = 2, Plus = 3
	}




	public enum ResourceRegion
    {
		Mexico,

		CAC,

		Panama,

		Colombia,

		Argentina,

		Chile_Paraguay_Uruguay
	}
}
