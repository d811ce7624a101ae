/*
 * Gives names to the alignment table dialog's controls, which arrive in a fixed order. It then
 * captions them from the Imp resources and fills the bearing/azimuth selector, whose selected
 * index IsAzimuth reads later.
 */
using System.Windows.Forms;

#region Own namespaces

using Imp = Rendarex.SelneLor.Civil.Resources.UI_CCAlignment_Dialog;

#endregion

namespace Rendarex.SelneLor.Civil.Control
{
    /// <summary>
    /// Gather all refences to controls on the alignment table dialog to navigate and
    /// modify the UI.
    /// </summary>
    public class CCAlignment_DialogControler
    {
        public Label         TagStep1;
        public Label         TagDecimal;
        public Label         TagRumboAzi;
        public Label         TagTabSize;
        public Button        BtnSelAlignment;
        public Button        BtnInsCC;
        public Button        BtnClose;
        public NumericUpDown FieldCCSize;
        public NumericUpDown FieldDecimal;
        public ComboBox      FieldRumAzi;

        /// <summary>
        /// The controls must come in this order: four labels, three buttons, two numeric fields and
        /// the combo box. If fewer than ten are passed, an IndexOutOfRangeException is thrown. A
        /// control of the wrong type becomes null through the as cast, and Translate or
        /// InitControls then throws when it touches it.
        /// </summary>
        public CCAlignment_DialogControler( params System.Windows.Forms.Control [] ctrls )
        {
            TagStep1
                = ctrls [ 0 ] as Label;
            TagDecimal
                = ctrls [ 1 ] as Label;
            TagRumboAzi
                = ctrls [ 2 ] as Label;
            TagTabSize
                = ctrls [ 3 ] as Label;
            BtnSelAlignment
                = ctrls [ 4 ] as Button;
            BtnInsCC
                = ctrls [ 5 ] as Button;
            BtnClose
                = ctrls [ 6 ] as Button;
            FieldCCSize
                = ctrls [ 7 ] as NumericUpDown;
            FieldDecimal
                = ctrls [ 8 ] as NumericUpDown;
            FieldRumAzi
                = ctrls [ 9 ] as ComboBox;

            // Both calls read the fields, so they run only after all ten assignments.
            Translate();
            InitControls();
        }

        /// <summary>
        /// Fills the Rumbo/Azimut selector with its items: index 0 is bearing and index 1 azimuth.
        /// </summary>
        private void InitControls()
        {
            // Clearing first removes any items set elsewhere, which keeps index 0 as bearing and
            // index 1 as azimuth.
            FieldRumAzi.Items.Clear();

            FieldRumAzi.Items.Add( Imp.Item_Rumbo );
            FieldRumAzi.Items.Add( Imp.Item_Azimut );
        }

        /// <summary>
        /// All labels of UI are tranlated
        /// </summary>
        void Translate()
        {
            TagStep1.Text
                = Imp.TagStep1;
            TagDecimal.Text
                = Imp.TagDecimalPres;
            TagRumboAzi.Text
                = Imp.TagRumboAzimut;
            TagTabSize.Text
                = Imp.TagTableTextSize;
            BtnSelAlignment.Text
                = Imp.BtnSelAlignment;
            BtnInsCC.Text
                = Imp.BtnInsTable;
            BtnClose.Text
                = Imp.BtnFinish;
        }

        /// <summary>
        /// Returns TRUE if Azimuth is current selected
        /// </summary>
        public bool IsAzimuth
        {
            get
            {
                // With nothing selected, SelectedIndex is -1, so this reads false, the same as
                // bearing.
                return FieldRumAzi.SelectedIndex == 1;
            }
        }
    }
}
