/*
 * Wraps the nineteen controls of the table dialog so that other code can reach them by name. The
 * constructor receives the controls by position and casts each one to its expected type. It then
 * writes the localized texts into the labels, buttons and checkbox, and fills the Rumbo/Azimut
 * selector. IsAzimuth reads the user's choice from that selector, relying on the order in which
 * the items were added.
 */
using System.Windows.Forms;

#region Own namespaces

using NC            = Rendarex.SelneLor;
using Imp           = Rendarex.SelneLor.Resources.UI_CC_Dialog;

#endregion

namespace Rendarex.SelneLor.Control
{
    /// <summary>
    /// Gather all refences to controls on dialog to navigate and
    /// modify the UI.
    /// </summary>
    public class CC_DialogControlor
    {
        /// <summary>
        /// These fields are filled only by the constructor, from fixed positions in its argument
        /// array.
        /// </summary>
        public Label         TagStep1;                                                         
        public Label         TagStep2;
        public Label         TagStep3;
        public Label         TagEst;
        public Label         TagTabSize;
        public Label         TagDecimal;
        public Label         TagRumboAzi;
        public Label         TagLabelSize;
        public Button        BtnSelPol;
        public Button        BtnSelEst;
        public Button        BtnSelPV;
        public Button        BtnInsCC;
        public Button        BtnClose;
        public NumericUpDown FieldEst;
        public NumericUpDown FieldCCSize;
        public NumericUpDown FieldDecimal;
        public ComboBox      FieldRumAzi;
        public NumericUpDown FieldLabelSize;
        public CheckBox      EnableLabels;

        /// <summary>
        /// The ctrls array must hold at least nineteen controls, in the order the fields are
        /// declared. Fewer controls throw IndexOutOfRangeException. A control of the wrong type
        /// becomes null through the as casts, and then fails with a NullReferenceException in
        /// Translate or InitControls.
        /// </summary>
        public CC_DialogControlor( params System.Windows.Forms.Control [] ctrls )
        {
            TagStep1 
                = ctrls [ 0 ] as Label;
            TagStep2
                = ctrls [ 1 ] as Label;
            TagStep3
                = ctrls [ 2 ] as Label;
            TagEst
                = ctrls [ 3 ] as Label;
            TagTabSize
                = ctrls [ 4 ] as Label;
            TagDecimal
                = ctrls [ 5 ] as Label;
            TagRumboAzi
                = ctrls [ 6 ] as Label;
            TagLabelSize
                = ctrls [ 7 ] as Label;
            BtnSelPol
                = ctrls [ 8 ] as Button;
            BtnSelEst
                = ctrls [ 9 ] as Button;
            BtnSelPV
                = ctrls [ 10 ] as Button;
            BtnInsCC
                = ctrls [ 11 ] as Button;
            BtnClose
                = ctrls [ 12 ] as Button;
            FieldEst
                = ctrls [ 13 ] as NumericUpDown;
            FieldCCSize
                = ctrls [ 14 ] as NumericUpDown;
            FieldDecimal
                = ctrls [ 15 ] as NumericUpDown;
            FieldRumAzi
                = ctrls [ 16 ] as ComboBox;
            FieldLabelSize
                = ctrls [ 17 ] as NumericUpDown;
            EnableLabels
                = ctrls [ 18 ] as CheckBox;
            
            // Both calls use the fields cast above, so they must run after every assignment.
            Translate();
            InitControls();
        }

        /// <summary>
        /// Fills the Rumbo/Azimut selector with its items
        /// </summary>
        private void InitControls()
        {
            // Clearing first keeps repeated calls from adding duplicate items. It also leaves
            // SelectedIndex at -1, so IsAzimuth is false until the user picks an item.
            FieldRumAzi.Items.Clear();

            FieldRumAzi.Items.Add( NC.Resources.UI_CC_Dialog.Item_Rumbo);
            // Azimut is added second, which puts it at index 1; IsAzimuth depends on this
            // position.
            FieldRumAzi.Items.Add( NC.Resources.UI_CC_Dialog.Item_Azimut);
            
        }

        /// <summary>
        /// All labels of UI are tranlated
        /// </summary>
        void Translate()
        {
            // Only labels, buttons and the checkbox receive text. The numeric fields and the combo
            // box keep their designer values.
            TagStep1.Text
                = Imp.TagStep1;
            TagStep2.Text
                = Imp.TagStep2;
            TagStep3.Text
                = Imp.TagStep3;
            TagEst.Text
                = Imp.TagEstInicial;
            TagTabSize.Text
                = Imp.TagTableTextSize;
            TagDecimal.Text
                = Imp.TagDecimalPres;
            TagRumboAzi.Text
                = Imp.TagRumboAzimut;
            TagLabelSize.Text
                = Imp.TagLabSize;
            BtnSelPol.Text
                = Imp.BtnSelPol;
            BtnSelEst.Text
                = Imp.BtnSelEst;
            BtnSelPV.Text
                = Imp.BtnSelPV;
            BtnInsCC.Text
                = Imp.BtnInsTable;
            BtnClose.Text
                = Imp.BtnFinish;
            EnableLabels.Text
                = Imp.ChBoxLabV;
        }
        /// <summary>
        /// Returns TRUE if Azimuth is current selected
        /// </summary>
        public bool IsAzimuth
        {
            get
            {
                // An index of 0 (Rumbo) or -1 (nothing selected) both count as Rumbo.
                return FieldRumAzi.SelectedIndex == 1;
            }
        }
    }
}
