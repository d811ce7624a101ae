/*
 * Shows and edits a report header: two free-text fields, road, sector, a report type heading, and
 * month and year pickers. Data packs these controls into a CLReportHeaders and unpacks one back
 * into them. ReportTitle is a dependency property whose change callback writes the heading text,
 * so a bound title also appears in Data.ReportType. The pickers are filled only in the Loaded
 * handler, so a month or year given to Data before Loaded finds no matching item.
 */
using Rendarex.TelriTec.Reports.Core.Assets;
using Rendarex.TelriTec.Reports.Core.Model;
using System.Windows;
using System.Windows.Controls;

namespace Rendarex.TelriTec.Reports.Core.View.Controls
{
    /// <summary>
    /// Interaction logic for CLTableHeader.xaml
    /// </summary>
    public partial class CLTableHeader : UserControl
    {
        public CLReportHeaders Data 
        {
            get
            { 
                // Builds a new object on each read. Year is cast straight to int because the year
                // picker is filled with int items in UserControl_Loaded.
                return new CLReportHeaders() 
                { 
                    ADm = this.txt_ADm.Text, 
                    Dm = this.txt_Dm.Text, 
                    Month = this.cbo_month.SelectedItem.ToString(), 
                    ReportType = this.report_Header.Text,
                    Road = this.txt_road.Text, 
                    Sector = this.txt_sector.Text,
                    Year = (int)cbo_year.SelectedItem
                };
            }
            set
            {
                this.txt_ADm.Text = value.ADm;
                this.txt_Dm.Text = value.Dm;
                // IndexOf gives -1 when the month text is not one of the items, which leaves the
                // picker with no selection; the year below works the same way.
                this.cbo_month.SelectedIndex = this.cbo_month.Items.IndexOf(value.Month);
                this.report_Header.Text = value.ReportType;
                this.txt_road.Text = value.Road;
                this.txt_sector.Text = value.Sector;
                this.cbo_year.SelectedIndex = this.cbo_year.Items.IndexOf(value.Year);
            }
        }
        public static readonly DependencyProperty ReportTitleProperty;
        public string ReportTitle
        {
            get { return (string)GetValue(ReportTitleProperty); }
            set { SetValue(ReportTitleProperty, value); }
        }

        static CLTableHeader()
        {
            ReportTitleProperty = DependencyProperty.Register("ReportTitle", typeof(string), typeof(CLTableHeader), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender, ReportTitle_Changed));
        }
        private static void ReportTitle_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var item = (sender as CLTableHeader);
            item.report_Header.Text = e.NewValue.ToString();
        }

        public CLTableHeader()
        {
            InitializeComponent();
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            tag_ADm.Text = Strings.TAG_ADM;
            tag_Dm.Text = Strings.TAG_DM;
            tag_Month.Text = Strings.TAG_MONTH;
            tag_road.Text = Strings.TAG_ROAD;
            tag_sector.Text = Strings.TAG_SECTOR;
            tag_year.Text = Strings.TAG_YEAR;
            foreach (var item in Strings.LIST_MONTH.Split(','))
                this.cbo_month.Items.Add(item);
            // Month runs from 1 to 12, so subtracting one gives the zero-based index into the
            // split month list.
            this.cbo_month.SelectedIndex = System.DateTime.Now.Month - 1;
            var year = System.DateTime.Now.Year;
            // With current year Y, i runs from -10 to 14, so the list holds 25 years from Y+10
            // down to Y-14, and Y sits at index 10.
            for (int i = -10; i < 15; i++)
                this.cbo_year.Items.Add(year - i);
            this.cbo_year.SelectedIndex = this.cbo_year.Items.IndexOf(year);
        }
    }
}
