/*
 * Lets the user pick the EST and PV points of the table on the drawing, one method for each. Each
 * method builds a Picker with its own prompt, runs it through an EditorUserInteractionWrapper tied
 * to the given form control, and passes the picked point to the options object for validation. EST
 * has to be picked before PV, because CC_Options.ValidatePV rejects any PV while the current EST
 * is not a vertex of the polyline.
 */
using Autodesk.AutoCAD.Geometry;

#region Own namespaces

using NC                        = Rendarex.SelneLor;
using Runtime                   = Rendarex.SelneLor.Runtime;
using Notices                   = Rendarex.SelneLor.Resources.Notices;

#endregion

namespace Rendarex.SelneLor.Control
{
    /// <summary>
    /// Class contains all suport method for Easting and Northing columns.
    /// </summary>
    public class CC_Actions
    {
        /// <summary>
        /// Selection of initial Point of Table.
        /// </summary>
        internal static Point3d SelectEST(System.Windows.Forms.Control control,  Model.OptionsCC opt  )
        {
            Runtime.EditorUserInteractionWrapper<object, Point3d> addWrapper
                = new Runtime.EditorUserInteractionWrapper<object, Point3d>
                (
                    control

                    , new Runtime.EditorUserInteractionWrapper<object, Point3d>.ActionTransaction
                    (
                        delegate ( object [] data )
                            {
                                Point3d pt;
                                Control.Picker picker
                                    = new Control.Picker( Notices.SelPt_Est, false );

                                if ( picker.Point( out pt, "" ) )
                                    return pt;
                                // A cancelled or failed pick returns the default point, the
                                // origin. That point still goes through validation below.
                                return default( Point3d );
                            }
                    )
                );

            // In CC_Options the validator returns the picked point, or the origin after showing a
            // message box. The caller therefore receives the origin for every rejected pick.
            return opt.ValidateEst( addWrapper.Run () );
        }

        /// <summary>
        /// Selection of the PV Point of Table
        /// </summary>
        internal static Point3d SelectPV(System.Windows.Forms.Control control,  Model.OptionsCC opt  )
        {
            Runtime.EditorUserInteractionWrapper<object, Point3d> addWrapper
                = new Runtime.EditorUserInteractionWrapper<object, Point3d>
                (
                    control

                    , new Runtime.EditorUserInteractionWrapper<object, Point3d>.ActionTransaction
                    (
                        delegate ( object [] data )
                            {
                                Point3d pt;
                                Control.Picker picker
                                    = new Control.Picker( Notices.SelPt_PV, false );

                                if ( picker.Point( out pt, "" ) )
                                    return pt;
                                return default( Point3d );
                            }
                    )
                );

            // Same flow as SelectEST, except ValidatePV also requires the point to be a vertex
            // next to the current EST.
            return opt.ValidatePV( addWrapper.Run() );
        }
    }
}
