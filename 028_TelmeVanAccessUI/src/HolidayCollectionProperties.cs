/*
 * Shows a holiday collection in the PropertiesBase dialog. The constructor adds a read-only grid
 * on an extra Holidays tab. LoadControls fills the name, the description and one grid row per
 * holiday, ordered by date. GetControls writes back only the trimmed name and description, so the
 * holidays themselves cannot be changed here.
 */
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The properties of the holidays collection: its name on the main tab and, on the holidays
    /// tab, the holidays it holds with their dates, durations and types.
    /// </summary>
    public class HolidayCollectionProperties : PropertiesBase
    {
        private readonly HolidayCollection _holidays;
        /// <summary>
        /// Users cannot edit, add or delete rows, so the grid only displays the holidays.
        /// </summary>
        private readonly DataGridView _dataGridViewHolidays = new DataGridView
        {
            Name = "_dataGridViewHolidays", Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false,
            AllowUserToDeleteRows = false, RowHeadersVisible = false, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        };

        public HolidayCollectionProperties(HolidayCollection holidays)
            : base(holidays)
        {
            _holidays = holidays;
            IsEditMode = true;

            _dataGridViewHolidays.Columns.Add("Name", "Name");
            _dataGridViewHolidays.Columns.Add("Date", "Date");
            _dataGridViewHolidays.Columns.Add("Duration", "Duration (days)");
            _dataGridViewHolidays.Columns.Add("Type", "Type");
            var tabPageHolidays = new TabPage { Name = "_tabPageHolidays", Text = "Holidays" };
            tabPageHolidays.Controls.Add(_dataGridViewHolidays);
            // The Holidays tab is added after the tabs the base dialog already has.
            _TabControlProperties.TabPages.Add(tabPageHolidays);
        }

        protected override void LoadControls()
        {
            _TextBoxName.Text = _holidays.Name;
            _TextBoxDescription.Text = _holidays.Description;
            // The grid is cleared first so that loading again does not duplicate the rows.
            _dataGridViewHolidays.Rows.Clear();
            // Items that are not Holiday objects are skipped, and the rest are sorted by date,
            // earliest first.
            foreach (Holiday holiday in _holidays.Cast<object>().OfType<Holiday>().OrderBy(h => h.Date))
            {
                _dataGridViewHolidays.Rows.Add(holiday.Name, holiday.Date.ToShortDateString(), holiday.Duration, holiday.Type);
            }
        }

        protected override void GetControls()
        {
            // Trimming drops leading and trailing spaces, so a name of only spaces is saved as
            // empty.
            _holidays.Name = _TextBoxName.Text.Trim();
            _holidays.Description = _TextBoxDescription.Text.Trim();
        }
    }
}
