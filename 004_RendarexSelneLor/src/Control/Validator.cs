/*
 * Extension checks over polyline vertices: whether a point matches a vertex, and whether two
 * points are adjacent vertices, counting the wrap from last to first. A third helper removes a
 * duplicated closing vertex. Matching uses Point3d.IsEqualTo with its default tolerance.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Rendarex.SelneLor.Control
{
	public static class Validator
	{
		public static bool IsVertexValid(this Point3d point3d, Polyline pl)
		{
                var ans = false;
                // A null polyline or no matching vertex gives false, and the loop stops at the
                // first match.
                if (pl != null)
                    for (int i = 0; i < pl.NumberOfVertices; i++)
                {
                    ans = pl.GetPoint3dAt(i).IsEqualTo(point3d);
                    if (ans)
                    { 
                        break; 
                    }

                }

            return ans;
        }

        public static void ClosePoly(this Polyline pl)
        {
            // First and last vertex must be exactly equal in 2D. pl must already be in the
            // database, because the callback reopens it by ObjectId, deletes the last vertex and
            // sets Closed.
            if (pl.GetPoint2dAt(0).Equals(pl.GetPoint2dAt(pl.NumberOfVertices - 1)))
            {
                var closePolyline = new Runtime.TransactionVoidWrapper<Polyline>(Transactions.DrawerTransactions.ClosePolyline);
                closePolyline.Run(pl);
            }
        }

        public static bool IsNextOrBefore(this Point3d point3d, Point3d valPt, Polyline pl)
        {
            var ptOneIndex = -1;
            var ptTwoIndex = -1;
            if (pl != null)
                for (int vrt = 0; vrt < pl.NumberOfVertices; vrt++)
                {
                    if (pl.GetPoint3dAt(vrt).IsEqualTo(point3d)) ptOneIndex = vrt;
                    else if (pl.GetPoint3dAt(vrt).IsEqualTo(valPt)) ptTwoIndex = vrt;
                    if (ptOneIndex != -1 && ptTwoIndex != -1) { break; }

                }
            var bothPtsExist = ptOneIndex != -1 && ptTwoIndex != -1;
            // With 4 vertices, indices 3 and 0 count as adjacent through the wrap, while 0 and 2
            // do not.
            var ptTwoIsNextVertexOfPtOne = ptOneIndex == ptTwoIndex - 1 || (ptOneIndex == pl.NumberOfVertices - 1 && ptTwoIndex == 0);
            var ptOneIsNextVertexOfPtTwo = ptOneIndex - 1 == ptTwoIndex || (ptOneIndex == 0 && ptTwoIndex == pl.NumberOfVertices - 1);
            return bothPtsExist && (ptTwoIsNextVertexOfPtOne ||  // is after?
                                    ptOneIsNextVertexOfPtTwo);   // is before?
        }
    }
}
