/*
 * Shows a report-header picker dialog whose caption is the given report title, and exposes the
 * edited headers from the tableHeaders control through Data. Its buttons close the dialog, giving
 * true only for the one whose content reads "Ok".
 */
namespace Rendarex.TelriTec.Reports.Core.View.Windows {
    using System.Windows;
    using System.Windows.Controls;
    using MahApps.Metro.Controls;
    using Controls;
    using Utils;
    using Model;

    /// <summary>
    /// Interaction logic for CLTablePickerWindow.xaml
    /// </summary>
    public partial class CLTablePickerWindow : MetroWindow {
        public CLReportHeaders Data => tableHeaders.Data;
        public CLTablePickerWindow(string reportTitle)
        {
            InitializeComponent();
            this.Title = reportTitle;
        }
        void Button_Click(object sender, RoutedEventArgs e)
        {

            Button btn = sender as Button;
            // The button is told apart by its visible text, so any other content, or a renamed Ok
            // button, gives false.
            if (btn.Content.ToString() == "Ok")
            {
                // Setting DialogResult requires the window to have been opened with ShowDialog; on
                // a window that is not modal, WPF throws.
                this.DialogResult = true;
            }
            else
            {
                this.DialogResult = false;
            }
            this.Close();
        }
    }
}
