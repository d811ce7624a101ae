/*
 * Abstract option set whose subclasses check the picked points PtEst and PtPV through ValidateEst
 * and ValidatePV, alongside numbering, decimals and azimuth settings.
 */
using Autodesk.AutoCAD.Geometry;

namespace Rendarex.SelneLor.Model
{
    public abstract class OptionsCC
    {
        public int TextSize;
        public int VertexStartIndex;
        public bool IsAzimuth;
        public Point3d PtEst;
        public Point3d PtPV;
        public bool NextDirection;
        public int PtEstIndex;
        public bool EnableVertexTagging;
        public int NumOfDecimals;

        public abstract Point3d ValidateEst(Point3d point3d);
        public abstract Point3d ValidatePV(Point3d point3d);
    }
}
