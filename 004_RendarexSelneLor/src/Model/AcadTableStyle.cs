/*
 * Holds the text height and table style for a generated table, both read from the active drawing's
 * database settings, plus a ByLayer color with index 8 built on each read.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;

namespace Rendarex.SelneLor.Model
{
    public class AcadTableStyle
    {
        public double TextSize;
        public ObjectId Style;
        public Color Color
        {
            get { return Color.FromColorIndex(ColorMethod.ByLayer, 8); }
        }

        public AcadTableStyle()
        {
            TextSize = Application.DocumentManager.MdiActiveDocument.Database.Textsize;
            Style = Application.DocumentManager.MdiActiveDocument.Database.Tablestyle;
        }
    }
}
