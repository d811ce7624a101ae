using Rendarex.SelneLor.Control;
using Rendarex.SelneLor.Model;

namespace Rendarex.SelneLor.Civil.Model
{
    /// <summary>
    /// Takes the polyline pick of CCSelectionOptions and adds nothing to it yet.
    /// </summary>
    public class CCCivSelectionOptions : Rendarex.SelneLor.Model.CC.CCSelectionOptions
    {
        public CCCivSelectionOptions()
        {

        }
    }
}
