/*
 * Holds the selected polyline together with its EST and PV vertices, checks those picks, and turns
 * the polyline into rows for the table. CCSelectionOptions lets the user pick the polyline.
 * CC_Langle sets one shared culture on the resource classes that later supply the table's texts.
 * In CC_Options, CalculateDirection must run before ProcessPolyline, because it sets PtEstIndex
 * and NextDirection, which ProcessPolyline reads. ProcessPolyline walks the vertices in table
 * order and creates one row for each side. It takes bearings and chord lengths from a line between
 * consecutive vertices, and uses arc length for bulged segments.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Windows.Forms;

#region Own namespaces

using NC          = Rendarex.SelneLor;
using Notices     = Rendarex.SelneLor.Resources.Notices;

#endregion

namespace Rendarex.SelneLor.Model.CC
{
    public class CCSelectionOptions : SelectionOptions
    {
        public override bool SelectParcel ( out object obj )
        {
            Entity entPol;
            NC.Control.Picker picker
                = new NC.Control.Picker ( Notices.SelEntity + "polilínea", false);
            
            // The picker accepts only Polyline entities, so a successful pick always yields a
            // polyline.
            bool result = picker.Entity( new System.Type[] { typeof( Polyline )}, out entPol, "");
            
            if ( result )
                obj = entPol as Polyline;
            else
                obj = null;
            // On failure obj is null, and the caller must check the return value before using obj.
            return result;
        }
    }

    public class CC_Langle
    {
        public CC_Langle()
        {
            // With no region given, the culture is es-CL. Culture is a static property on each
            // resource class, so this setting applies to every later lookup in the process.
            CultureInfo culture = SelectLanguage ( ResourceRegion.Chile_Paraguay_Uruguay );
            
            NC.Resources.Notices.Culture = culture;
            CC_Res.Culture = culture;
            NC.Resources.Errors.Culture = culture;
            NC.Resources.UI_CC_Dialog.Culture = culture;
        }

        public CC_Langle( ResourceRegion Region )
        {
            CultureInfo culture = SelectLanguage ( Region );

            NC.Resources.Notices.Culture = culture;
            CC_Res.Culture = culture;
            NC.Resources.Errors.Culture = culture;
            NC.Resources.UI_CC_Dialog.Culture = culture;
        }

        /// <summary>
        /// Select language depends on Regional region.
        /// The format for the language codes is specified by RFC #1766 as a two-letter, initial lowercase 
        /// culture code associated with an ISO 639-1 two-letter language code, 
        /// optionally followed by a hyphen and an ISO 3166 two-letter, uppercase subculture code (e.g. "en-US", "en-GB", "es-ES", "fr-FR"). 
        /// </summary>
        private CultureInfo SelectLanguage( ResourceRegion reg )
        {
            CultureInfo culture;
            // CAC maps to the neutral culture es. Any region not listed here falls through to
            // es-MX.
            if ( reg == ResourceRegion.Argentina )
                culture = new CultureInfo( "es-AR" );
            else if ( reg == ResourceRegion.Colombia )
                culture = new CultureInfo( "es-CO" );
            else if ( reg == ResourceRegion.Panama )
                culture = new CultureInfo( "es-PA" );
            else if ( reg == ResourceRegion.Chile_Paraguay_Uruguay )
                culture = new CultureInfo( "es-CL" );
            else if ( reg == ResourceRegion.CAC )
                culture = new CultureInfo( "es" );
            else
                culture = new CultureInfo( "es-MX" );
            
            return culture;
        }
    }

    public class CC_NodeData
    {
        public CC_NodeData ()
        {
        }

    }

    /// <summary>
    /// Contain all data that is necessary for an own type table.
    /// </summary>
    public class CC_Options : OptionsCC
    {
        /// <summary>
        /// The parcel that every method below reads. It must be set before any of them runs.
        /// </summary>
        public Polyline Pl;

        public string AreaFormatted
        {
            get
            {
                // The area comes from the polyline in drawing units and is shown with
                // NumOfDecimals places.
                return string.Format( "ÁREA: {0:N} m2", Control.StringUtility.FormatNumber( Pl.Area ,NumOfDecimals) );
            }
        }

        /// <summary>
        /// Fetch data from Closed polyline to data Table.
        /// </summary>
        public List<CC_Row> ProcessPolyline()
        {
            List<CC_Row> rows = new List<CC_Row> ();

            // PtEstIndex and NextDirection come from CalculateDirection; the returned array lists
            // vertex indices starting at EST in the order of the table.
            int [] plInOrden = NC.Control.Transactions.DrawerTransactions
                                    .GetPolylineVerticesInOrder( Pl , PtEstIndex, NextDirection);

            Point2d ptVertex;
            Point2d pt 
                = Pl.GetPoint2dAt(plInOrden[0]);

            // The first row only shows the starting vertex and its coordinates. Its EST and PV are
            // -1, which print as blank, and its distance is NaN.
            rows.Add( new CC_Row(Pl, IsAzimuth, NumOfDecimals, VertexStartIndex, Pl.GetPoint2dAt(plInOrden[ 0 ] )));
            SegmentType type;

            CC_Row row;
            int userCount = 0;
            // Each later vertex gets a row for the side that ends at it. With 4 vertices and
            // VertexStartIndex 1, the sides are 1-2, 2-3 and 3-4, with V equal to 2, 3 and 4.
            for( int i = 1; i< plInOrden.Length; i++ )
            {
                ptVertex = Pl.GetPoint2dAt(plInOrden[i]);
                pt = Pl.GetPoint2dAt(plInOrden[i-1]);
                row = new CC_Row()
                {

                    UseAzimuth
                        = IsAzimuth,

                    Est
                        = VertexStartIndex + userCount,

                    Pv
                        = VertexStartIndex + 1 + userCount,

                    V
                        = ( VertexStartIndex + 1 + userCount ),
                    X
                        = ptVertex.X,
                    Y
                        = ptVertex.Y,
                    NumOfDecimals 
                        = NumOfDecimals,
                    Parent
                        = Pl
                };
                userCount++;

                // A polyline stores each segment at the index of its start vertex. Walking
                // forward, the side ends at plInOrden[i] and starts at plInOrden[i-1], so the
                // segment is stored at plInOrden[i-1]. When walking the other way through the
                // array, the segment is stored at plInOrden[i].
                if (NextDirection)
                {
                    type = Pl.GetSegmentType( plInOrden[i-1] );
                    ExtractFromLineSegment( ref row, ptVertex, pt );

                    // This must run after ExtractFromLineSegment, which always writes the chord
                    // length; for an arc it is replaced by the arc length.
                    if ( type == SegmentType.Arc )
                        row.Distancia = SetArcDistance( plInOrden[ i - 1 ] );
                }
                else
                {
                    type = Pl.GetSegmentType( plInOrden[i] );
                    ExtractFromLineSegment( ref row, ptVertex, pt );

                    if ( type == SegmentType.Arc )
                        row.Distancia = SetArcDistance( plInOrden[ i ] );
                }
                rows.Add( row );
            }
            // The closing side runs from the last vertex back to the first. In the 4-vertex
            // example, EST is 4, PV is 1 and V is 1, so the table has n + 1 data rows.
            ptVertex = Pl.GetPoint2dAt( plInOrden[ 0 ] );
            pt = Pl.GetPoint2dAt( plInOrden[ plInOrden.Length - 1 ] );
            row = new CC_Row()
            {
                UseAzimuth
                    = IsAzimuth,
                // EST
                Est
                    = VertexStartIndex + plInOrden.Length -1 ,
                // PV
                Pv
                    = VertexStartIndex,

                V
                    = VertexStartIndex,

                X
                    = ptVertex.X,
                Y
                    = ptVertex.Y,
                NumOfDecimals 
                    = NumOfDecimals
                    , Parent = Pl
            };
            userCount ++;

            if ( NextDirection )
            {
                // The segment index is chosen the same way as in the loop, now for the segment
                // that joins the last and the first vertex.
                type = Pl.GetSegmentType( plInOrden[ plInOrden.Length - 1 ] );
                ExtractFromLineSegment( ref row, ptVertex, pt );

                if ( type == SegmentType.Arc )
                    row.Distancia = SetArcDistance( plInOrden[ plInOrden.Length - 1 ] );
            }
            else
            {
                type = Pl.GetSegmentType( plInOrden[ 0 ] );
                ExtractFromLineSegment( ref row, ptVertex, pt );

                if ( type == SegmentType.Arc )
                    row.Distancia = SetArcDistance( plInOrden[ 0 ] );
            }
            rows.Add( row );

            return rows;
        }

        private double SetArcDistance( int plIndex )
        {
            CircularArc2d arc               // Retrieving CircArc.
                = Pl.GetArcSegment2dAt(plIndex);
            
            // The bulge stored on a polyline vertex is tan(θ/4), so θ = 4·atan(|bulge|). A bulge
            // of 1 gives θ = π, a half circle. Its length is then π·r.
            double includedAngle            // Included angle of the arc.
                = 4 * Math.Atan( Math.Abs(Pl.GetBulgeAt(plIndex)));
            
            return includedAngle * arc.Radius;
        }

        private void ExtractFromLineSegment( ref CC_Row row, Point2d p0, Point2d pn )
        {
            // The line runs from the previous vertex to the current one, so the bearing follows
            // the direction of travel.
            LineSegment2d line              // Creating a virtual line that connect current point and pActive
                = new LineSegment2d(pn, p0);

            // The angle is in radians, counterclockwise from the X axis. GetRumbo and GetAzimut
            // convert it to degrees.
            double angle                    // Calc angle of virtual line.
                = line.Direction.Angle;

            row.Rumbo                       // Calculate rumbo of angle
                = NC.Control.AcadUnitConvertor.GetRumbo(angle);
            
            row.Azimut                      // Calculate Azimut of angle.
                = NC.Control.AcadUnitConvertor.GetAzimut(angle);
            
            // For an arc this chord length is overwritten by the caller.
            row.Distancia                   // Distancia
                = line.Length;
        }

        /// <summary>
        /// Revisa que el estaca y Pv tengan dentro de su lista de puntos
        /// </summary>
        internal bool IsValid()
        {
            // A null polyline returns false without a message. Otherwise the message names which
            // of EST and PV is not a vertex of Pl.
            if ( Pl != null )
            {
                bool v_Est
                    = Control.Validator.IsVertexValid( PtEst, Pl );
                bool v_PV
                    = Control.Validator.IsVertexValid( PtPV, Pl );

                if ( v_Est && v_PV )
                    return true;
                else if ( !v_Est && !v_PV )
                {
                    MessageBox.Show(Resources.Errors.BothPointsMissing);
                    return false;
                }
                else if ( v_Est && !v_PV )
                {
                    MessageBox.Show(Resources.Errors.PVPointsMissing);
                    return false;
                }
                else if ( !v_Est && v_PV )
                {
                    MessageBox.Show( Resources.Errors.ESTPointsMissing );
                    return false;
                }
                else
                    return false;
            }
            return false;
        }
        
        /// <summary>
        /// Validate PtEst with default conditions for
        /// SelneLor Tables. 
        /// </summary>
        public override Point3d ValidateEst ( Point3d pt )
        {
            // Checks run in order. A point that is not a vertex reports PtNotBelong, even when it
            // also equals PV.
            bool cond1
                = Control.Validator.IsVertexValid( pt, Pl );

            bool cond2 = !pt.IsEqualTo(PtPV);

            if ( cond1 && cond2 )
                return pt;
            else if ( !cond1 )
            {
                MessageBox.Show( NC.Resources.Errors.PtNotBelong );
                // A rejected point comes back as the origin after a message box. SelectEST passes
                // it on unchanged.
                return new Point3d() ;
            }
            else if ( !cond2 )
            {
                MessageBox.Show( NC.Resources.Errors.PtDefinedAsPV );
                return new Point3d();
            }
            else
            {
                MessageBox.Show( NC.Resources.Errors.PtInvalid );
                return new Point3d();
            }
        }

        /// <summary>
        /// Validate PtPV with conditions foc
        /// SelneLor Tables
        /// </summary>
        public override Point3d ValidatePV ( Point3d pt )
        {
            // A PV is accepted only if EST is already a valid vertex, the point is a vertex, it
            // differs from EST, and it sits right before or after EST.
            bool cond1
                = Control.Validator.IsVertexValid( pt, Pl );

            bool cond2
                = Control.Validator.IsVertexValid( PtEst, Pl );

            bool cond3 = !pt.IsEqualTo(PtEst);

            if ( cond1 && cond3 && cond2 )
            {
                if ( Control.Validator.IsNextOrBefore( pt, PtEst, Pl ) )
                    return pt;
                else
                {
                    MessageBox.Show( NC.Resources.Errors.PVMustBeNextOrBefore );
                    return new Point3d();
                }
            }
            else if ( !cond2 )
            {
                MessageBox.Show( NC.Resources.Errors.SelFirstPtEst );
                return new Point3d();
            }
            else if ( !cond1 )
            {
                MessageBox.Show( NC.Resources.Errors.PtNotBelong );
                return new Point3d();
            }
            else if ( !cond3 )
            {
                MessageBox.Show( NC.Resources.Errors.PtDefinedAsEST );
                return new Point3d();
            }
            else
            {
                MessageBox.Show( NC.Resources.Errors.PtInvalid );
                return new Point3d();
            }
        }

        /// <summary>
        /// Calculate the direction of the distribution of the
        /// vertices in the Polyline in relation to the EST and PV points.
        /// </summary>
        internal bool CalculateDirection ()
        {
            // Both indices are reset to -1 before the search. If IsValid fails, PtEstIndex stays
            // -1 and NextDirection keeps its old value.
            bool result = IsValid();
            PtEstIndex = -1;
            int pvIndex = -1;
            if ( result )
            {
                for ( int i = 0; i < Pl.NumberOfVertices; i++ )
                {
                    // Because of else if, a vertex that matches EST is never tested against PV.
                    // The loop stops once both are found.
                    if ( Pl.GetPoint3dAt( i ).IsEqualTo( PtEst ) )
                        PtEstIndex = i;
                    else if ( Pl.GetPoint3dAt( i ).IsEqualTo( PtPV ) )
                        pvIndex = i;

                    if ( PtEstIndex != -1 && pvIndex != -1 )
                        break;
                }
                // True when PV is the vertex after EST in the array, including the wrap from the
                // last vertex to 0. With 5 vertices, EST 4 and PV 0 give true, and EST 2 and PV 1
                // give false.
                NextDirection   // Identify how is distributed the vertex in the array
                                // of the polyline, in relation with EST and PV
                    = ( ( PtEstIndex == (pvIndex - 1) || 
                        ( PtEstIndex == (Pl.NumberOfVertices - 1) && pvIndex == 0))? true: false);
            }
            return result;
        }
    }
}
