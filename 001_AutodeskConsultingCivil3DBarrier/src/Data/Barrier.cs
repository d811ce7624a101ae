/*
 * Holds the settings chosen for one barrier and stores them as XData on a Civil 3D alignment.
 * UpdateEntityXData passes each of the nine settings to XData.SetObjectXData under its own label.
 * ReadEntityXData reads back only the entry labelled "Align:".
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Consulting.Civil3D.Barriers.Data
{
    public class Barrier
    {
        #region Public Properties

        public string Alignment { get; set; }
        public bool IsBarrier { get; set; }
        public BarrierType Type { get; set; }
        public string Post { get; set; }
        public double PostSpacing { get; set; }
        public string TerminalLead { get; set; }
        public string TerminalTrail { get; set; }
        public string Layer { get; set; }
        public bool FlipProfile { get; set; }
        #endregion

        #region Public Functions

        /// <summary>
        /// Every setting is written even after one call has returned true, because each call is its
        /// own statement rather than part of a short-circuit chain. The result is true if at least
        /// one of the nine calls returned true, and false only when all of them returned false.
        /// </summary>
        public bool UpdateEntityXData(Autodesk.Civil.DatabaseServices.Alignment align)
        {
            var setoptions = false;

            if (XData.SetObjectXData("Align:", Alignment, align)) setoptions = true;
            if (XData.SetObjectXData("IsBarrier:", IsBarrier, align)) setoptions = true;
            if (XData.SetObjectXData("Type:", Type, align)) setoptions = true;
            if (XData.SetObjectXData("Post:", Post, align)) setoptions = true;
            if (XData.SetObjectXData("PostSpacing:", PostSpacing, align)) setoptions = true;
            if (XData.SetObjectXData("TerminalLead:", TerminalLead, align)) setoptions = true;
            if (XData.SetObjectXData("TerminalTrail:", TerminalTrail, align)) setoptions = true;
            if (XData.SetObjectXData("Layer:", Layer, align)) setoptions = true;
            if (XData.SetObjectXData("FlipProfile:", FlipProfile, align)) setoptions = true;

            return setoptions;
        }

        /// <summary>
        /// The other eight labels written by UpdateEntityXData are not read here; the caller gets
        /// only the string found under "Align:".
        /// </summary>
        public string ReadEntityXData(Autodesk.Civil.DatabaseServices.Alignment align)
        {
            return XData.ExtractXDataFromDbObject("Align:", align);
        }
        #endregion
    }
}
