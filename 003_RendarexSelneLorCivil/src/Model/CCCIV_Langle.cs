using Rendarex.SelneLor.Civil.Resources;
using Rendarex.SelneLor.Model;
using Rendarex.TelriTec.Utility;
using System.Globalization;

namespace Rendarex.SelneLor.Civil.Model
{
    public class CCCIV_Langle
    {
        public CCCIV_Langle()
        {
            // The region is fixed to CL, so every label resolves to es-CL.
            var cul = SelectLanguage (ResourceRegion.CL);
            Notices.Culture = cul;
            CC_Aligment_Res.Culture = cul;
            UI_CCAlignment_Dialog.Culture = cul;
        }
        /// <summary>
        /// Any region not listed falls back to es-MX; ES maps to neutral "es".
        /// </summary>
        private CultureInfo SelectLanguage(ResourceRegion reg) =>
            reg == ResourceRegion.AR ? new CultureInfo("es-AR") : 
                (reg ==  ResourceRegion.CO ? new CultureInfo("es-CO") :
                    (reg == ResourceRegion.PA ? new CultureInfo("es-PA") :
                        (reg == ResourceRegion.CL ? new CultureInfo("es-CL") :
                            (reg == ResourceRegion.ES ? new CultureInfo("es") : new CultureInfo("es-MX")))));
    }
}
