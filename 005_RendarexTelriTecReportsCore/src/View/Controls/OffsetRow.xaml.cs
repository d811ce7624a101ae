/*
 * Edits the horizontal offset of one cross-section row, using a left box, a right box and two
 * buttons that switch the active side. Changes flow from the dependency properties into the
 * controls. They also flow back into the VFEntry at ListIndex when that index is set and the
 * static List is present: the side sets LeftOrientation, and parsed text sets DistanceLeft or
 * DistanceRight. CrossSectionTable fills List when it loads, so every OffsetRow writes into the
 * same ListView.
 */
using Rendarex.TelriTec.Reports.Core.Model;
using Rendarex.TelriTec.Reports.Core.View.UIController;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Rendarex.TelriTec.Reports.Core.View.Controls
{
    /// <summary>
    /// Interaction logic for OffsetRow.xaml
    /// </summary>
    public partial class OffsetRow : UserControl
    {
        #region STATIC           
        public static ListView List;
        public int ListIndex 
        {
            get { return (int)GetValue(ListIndexProperty); }
            set { SetValue(ListIndexProperty, value); }
        }
        public static readonly DependencyProperty ListIndexProperty;
        public bool? IsLeftOffset
        {
            get { return (bool?)GetValue(IsLeftOffsetProperty); }
            set { SetValue(IsLeftOffsetProperty, value); }
        }
        public string Text
        {
            get { return (string)GetValue(TextProperty); }
            set { SetValue(TextProperty, value); }
        }
        public string LeftOffset
        { 
            get { return this.tbox_lft.Text; }
            set { this.tbox_lft.Text = value; }  
        }
        public string RightOffset
        {
            get { return this.tbox_rgt.Text; }
            set { this.tbox_rgt.Text = value; }
        }

        public static readonly DependencyProperty IsLeftOffsetProperty;
        public static readonly DependencyProperty TextProperty;
        static OffsetRow()
        {
            IsLeftOffsetProperty = DependencyProperty.Register("IsLeftOffset", typeof(bool?), typeof(OffsetRow), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender, IsLeftOffset_Changed));
            TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(OffsetRow), new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.AffectsRender, Text_Changed));
            // ListIndex defaults to -1, which every write-back check treats as not linked to any
            // row.
            ListIndexProperty = DependencyProperty.Register("ListIndex", typeof(int), typeof(OffsetRow), new FrameworkPropertyMetadata(-1, FrameworkPropertyMetadataOptions.AffectsRender, Index_Changed));
        }
        /// <summary>
        /// IsLeftOffset must hold a value when Text changes, since its Value picks which box
        /// receives the new text.
        /// </summary>
        private static void Text_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var item = (sender as OffsetRow);
            var text = e.NewValue.ToString();
            if (item.IsLeftOffset.Value)
                item.tbox_lft.Text = text;
            else
                item.tbox_rgt.Text = text;
        }
        private static void Index_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {}
        #endregion
        public OffsetRow()
        {
            InitializeComponent();
        }

        #region EXE
        private static void IsLeftOffset_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var item = (sender as OffsetRow);
            // The entry is looked up by position in the shared list, so ListIndex must point at an
            // existing row.
            if (item.ListIndex != -1 && List != null)
                (List.Items[item.ListIndex] as VFEntry).LeftOrientation = (bool)e.NewValue;

            // The button for the side already active is hidden, so only the button that switches
            // to the other side is shown.
            if ((bool)e.NewValue)
            {
                item.btn_enable_lft.Visibility = Visibility.Hidden;
                item.btn_enable_rgt.Visibility = Visibility.Visible;
            }
            else
            {
                item.btn_enable_rgt.Visibility = Visibility.Hidden;
                item.btn_enable_lft.Visibility = Visibility.Visible;
            }
        }
        #endregion

        #region UI
        private void OnPaste(object sender, DataObjectPastingEventArgs e)
        {
            UIControllerUtils.ValidateOnPasteAsNumber(sender as TextBox, e);
        }
        private void OnInput_Changed(object sender, TextCompositionEventArgs e)
        {
            UIControllerUtils.ValidateInputAsNumber(e, false);
        }
        /// <summary>
        /// Setting the property runs IsLeftOffset_Changed, which swaps the buttons and updates the
        /// entry's LeftOrientation.
        /// </summary>
        private void btn_enable_lft_Click(object sender, RoutedEventArgs e)
        {
            IsLeftOffset = true;
        }
        private void btn_enable_rgt_Click(object sender, RoutedEventArgs e)
        {
            IsLeftOffset = false;
        }
        private void tbox_TextChanged(object sender, TextChangedEventArgs e)
        {
            double val;
            // Text that does not parse as a double leaves the entry unchanged. The field written
            // follows IsLeftOffset, not which box raised the event.
            if (ListIndex != -1 && List != null && double.TryParse((sender as TextBox).Text, out val))
            {
                if(IsLeftOffset.Value)
                    (List.Items[ListIndex] as VFEntry).DistanceLeft = val;
                else
                    (List.Items[ListIndex] as VFEntry).DistanceRight = val;
            }
        }
        #endregion
    }

}
