/*
 * Extension methods that keep a WPF text box numeric, one checking pasted text and one checking
 * each typed character; both reject input by cancelling or handling the event.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Rendarex.TelriTec.Reports.Core.View.UIController
{
    public static class UIControllerUtils
    {
        public static void ValidateOnPasteAsNumber(this TextBox sender, DataObjectPastingEventArgs e)
        {
            if (e.DataObject.GetDataPresent(typeof(string)))
            {
                string sValue = (string)e.DataObject.GetData(typeof(string));

                // Text that does not parse as a double cancels the whole paste, while non-string
                // data passes through.
                if (!double.TryParse(sValue, out double dValue))
                    e.CancelCommand();
            }
        }

        public static void ValidateInputAsNumber(this TextCompositionEventArgs e, bool allowNegatives = false)
        {
            bool isDotted = (e.Source as TextBox).Text.Count(x => x == '.') > 0;
            bool isNegative = (e.Source as TextBox).Text.Count(x => x == '-') > 0;

            string testString = "0123456789.-";

            if (testString.Contains(e.Text))
            {
                // Setting Handled rejects the keystroke: with text "3.5", a typed "." is blocked,
                // as is a second "-" or any "-" when negatives are off.
                if (allowNegatives & isNegative & e.Text == "-")
                    e.Handled = true;
                else if (!allowNegatives & e.Text == "-")
                    e.Handled = true;
                else
                    if (isDotted & e.Text == ".") e.Handled = true;
            }
            else
                e.Handled = true;
        }
    }
}
