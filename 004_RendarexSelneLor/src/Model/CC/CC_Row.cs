/*
 * Holds one row of the table: a side given by its EST and PV vertex numbers, its bearing, its
 * length, and the vertex V with its coordinates. Data turns a row into the seven cells that
 * Table_CC expects, with -1 numbers printed as blank. ToString uses the same cells.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NC = Rendarex.SelneLor;

namespace Rendarex.SelneLor.Model.CC
{
    /// <summary>
    /// Contain a Class with specific properties of a SelneLor Table.
    /// </summary>
    public class CC_Row : BasicRow
    {

        /// <summary>
        /// Parent must be a Polyline; otherwise the as cast gives null and reading Handle throws.
        /// </summary>
        public override Handle Handle
        {
            get
            {
                return
                       ( Parent as Polyline ).Handle;
            }
        }

        /// <summary>
        /// -1 in Est or Pv means no side, which Data prints as an empty cell.
        /// </summary>
        public int Est;
        public int Pv;
        public int V;

        /// <summary>
        /// Builds the opening row for the starting vertex, which has no side. Its bearing is empty
        /// and its distance is NaN.
        /// </summary>
        public CC_Row( Polyline pl, bool isAzimuth, int numOfDecimals, int vertexStartIndex, Point2d vertex )
        {
            UseAzimuth
                = isAzimuth;
            Est
                = -1;
            Pv
                = -1;
            V
                = vertexStartIndex;
            X
                = vertex.X;
            Y
                = vertex.Y;
            NumOfDecimals
                = numOfDecimals;
            Parent
                = pl;
            Azimut
                = string.Empty;
            Rumbo
                = string.Empty;
            Distancia
                = double.NaN;
            

        }

        /// <summary>
        /// The defaults here are overwritten by the object initializers in
        /// CC_Options.ProcessPolyline.
        /// </summary>
        public CC_Row ()
        {
            UseAzimuth
                = false;
            Est
                = -1;
            Pv
                = -1;
            V
                = 1;
            X
                = double.NaN;
            Y
                = double.NaN;
            NumOfDecimals
                = 2;
            Parent
                = null;
            Azimut
                = string.Empty;
            Rumbo
                = string.Empty;
            Distancia
                = double.NaN;
        }

        /// <summary>
        /// Extract data specific for the type CC Table.
        /// </summary>
        public override string[] Data
        {
            get
            {
                // The order must match the seven columns of Table_CC. Y comes before X, under the
                // Y and X sub-headers.
                return new string[]
                {
                    // EST
                    this.Est != -1 ? Est.ToString() : string.Empty
                    // PV
                    , this.Pv != -1 ? Pv.ToString() : string.Empty
                    // Azimut or Rumbo
                    , ( this.UseAzimuth ) ? Azimut : Rumbo
                    // Length
                    , NC.Control.StringUtility.FormatNumber( this.Distancia, NumOfDecimals )
                    // V.
                    , this.V.ToString()
                    // Coords
                    , NC.Control.StringUtility.FormatNumber( this.Y, NumOfDecimals )
                    , NC.Control.StringUtility.FormatNumber( this.X, NumOfDecimals )
                };
            }
        }

        /// <summary>
        /// Sobreescritura del método ToString
        /// </summary>
        public override string ToString()
        {
            // Data is rebuilt on every access, so this call builds the array seven times.
            return string.Format("EST:{0} PV: {1} {2}: {3} D:{4} V:{5} Y:{6} X:{7}"
                                    , Data[0], Data[1], (UseAzimuth ? "Azimut" : "Rumbo")
                                    , Data[2], Data[3]
                                    , Data[4], Data[5], Data[6]);
        }
    }
}
