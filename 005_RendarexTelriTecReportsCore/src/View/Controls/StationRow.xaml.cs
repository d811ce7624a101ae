/*
 * Shows a station value either as a formatted button caption or as an editable text box, and
 * writes parsed edits back into a row of a shared list. Setting Text fills the text box and the
 * caption. Clicking the button hides it and focuses the box, and Enter or losing focus shows it
 * again with the value reformatted. Each text change that parses as a double is stored in the
 * VFEntry at ListIndexSt in the static List, so both must be set before edits reach the list.
 */
using Microsoft.Win32;
using Rendarex.TelriTec.Reports.Core.Controller;
using Rendarex.TelriTec.Reports.Core.Model;
using Rendarex.TelriTec.Reports.Core.Properties;
using Rendarex.TelriTec.Reports.Core.View.UIController;
using Rendarex.TelriTec.Reports.Core.View.Utils;
using Newtonsoft.Json;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;

namespace Rendarex.TelriTec.Reports.Core.View.Controls
{
    public partial class StationRow : UserControl
    {
        /// <summary>
        /// Static, so one list is shared by every StationRow; while it is null, edits are not
        /// written back.
        /// </summary>
        public static ListView List;

        public string Text
        {
            get { return (string)GetValue(TextProperty); }
            set { SetValue(TextProperty, value); }
        }

        public static readonly DependencyProperty TextProperty =
            DependencyProperty.Register("Text", typeof(string), typeof(StationRow), new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.AffectsRender, new PropertyChangedCallback(Text_Changed)));

        public int ListIndexSt
        {
            get { return (int)GetValue(ListIndexStProperty); }
            set { SetValue(ListIndexStProperty, value); }
        }

        /// <summary>
        /// The default of -1 marks a row not bound to a list item, and tbox_station_TextChanged
        /// then skips the write-back.
        /// </summary>
        public static readonly DependencyProperty ListIndexStProperty =
            DependencyProperty.Register("ListIndexSt", typeof(int), typeof(StationRow), new FrameworkPropertyMetadata(-1, FrameworkPropertyMetadataOptions.AffectsRender, new PropertyChangedCallback(Index_Changed)));

        private static void Index_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
        }

        private static void Text_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            StationRow sr = sender as StationRow;

            // Text that does not parse leaves the text box as it was but shows the caption for 0;
            // for example, "abc" gives FormatStation(0).
            string val = e.NewValue.ToString();
            if (double.TryParse(val, out double num))
                sr.tbox_station.Text = val;
            else
                num = 0;
            sr.btn_station.Content = ReportUtils.FormatStation(num);
        }

        public StationRow()
        {
            InitializeComponent();
        }
        private void OnPaste(object sender, DataObjectPastingEventArgs e)
        {
            UIControllerUtils.ValidateOnPasteAsNumber(sender as TextBox, e);
            // Uses the string overload of FormatStation on the box's Text as it stands when this
            // handler runs.
            btn_station.Content = ReportUtils.FormatStation((sender as TextBox).Text);
        }

        private void OnInput_Changed(object sender, TextCompositionEventArgs e)
        {
            UIControllerUtils.ValidateInputAsNumber(e, false);
            btn_station.Content = ReportUtils.FormatStation((sender as TextBox).Text);
        }

        private void IntroKey_Pressed(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Enter)
            {
                btn_station.Visibility = Visibility.Visible;
                // If the text does not parse, the button reappears with its previous caption.
                if (double.TryParse(tbox_station.Text, out double num))
                    btn_station.Content = ReportUtils.FormatStation(num);
            }
        }

        private void lost_focus(object sender, RoutedEventArgs e)
        {
            btn_station.Visibility = Visibility.Visible;
            if (double.TryParse(tbox_station.Text, out double num))
                btn_station.Content = ReportUtils.FormatStation(num);
        }

        private void btn_enable_input_Click(object sender, RoutedEventArgs e)
        {
            // Hides the caption button and gives logical focus within station_content to the text
            // box for editing.
            btn_station.Visibility = Visibility.Collapsed;
            FocusManager.SetFocusedElement(station_content, tbox_station);
        }

        private void tbox_station_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Text that does not parse, such as an empty box, leaves the entry's Station
            // unchanged.
            if (ListIndexSt != -1 && List != null)
                if (double.TryParse((sender as TextBox).Text, out double newSation))
                    (List.Items[ListIndexSt] as VFEntry).Station = newSation;
        }
    }
}
