using Rendarex.SelneLor.Control;
using Rendarex.SelneLor.Model;

namespace Rendarex.SelneLor.Civil.Model
{
    /// <summary>
    /// Adds nothing yet to SelectionOptions.
    /// </summary>
    public class CCCivSelectionOptions : SelectionOptions
    {
        public CCCivSelectionOptions()
        {

        }
    }
}
