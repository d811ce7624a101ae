using Rendarex.SelneLor.Civil.Resources;
using Rendarex.SelneLor.Model;
using System.Globalization;

namespace Rendarex.SelneLor.Civil.Model
{
    public class CCCIV_Langle
    {
        public CCCIV_Langle()
        {
            // The region is fixed to Chile_Paraguay_Uruguay, so every label resolves to es-CL.
            var cul = SelectLanguage (ResourceRegion.Chile_Paraguay_Uruguay);
            Notices.Culture = cul;
            CC_Aligment_Res.Culture = cul;
            UI_CCAlignment_Dialog.Culture = cul;
        }
        /// <summary>
        /// Any region not listed falls back to es-MX; CAC maps to neutral "es".
        /// </summary>
        private CultureInfo SelectLanguage(ResourceRegion reg) =>
            reg == ResourceRegion.Argentina ? new CultureInfo("es-AR") : 
                (reg ==  ResourceRegion.Colombia ? new CultureInfo("es-CO") :
                    (reg == ResourceRegion.Panama ? new CultureInfo("es-PA") :
                        (reg == ResourceRegion.Chile_Paraguay_Uruguay ? new CultureInfo("es-CL") :
                            (reg == ResourceRegion.CAC ? new CultureInfo("es") : new CultureInfo("es-MX")))));
    }
}
