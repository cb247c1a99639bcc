/*
 * Reuses the inherited elevator floor time zone dialog for cabinet latches: the constructor
 * retitles it and widens the form and its grid. BuildDataViewGrid must then be called to build the
 * base grid, relabel a column as the latch number, insert a read-only latch name column, and fill
 * the rows for CurrentElevatorACR.
 */
using System.ServiceModel;
using System.Windows.Forms;
using TelmeVan;
using TelmeVan.Access;
using TelmeVan.AccessUI.Controls;
using TelmeVan.AccessUI.PropertiesDialogs;
using TelmeVan.Common;
using TelmeVan.Controls;
using TelmeVan.Security;
using TelmeVan.WcfClient;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
	public class CabinetLatchTimezoneAssignment : ElevatorFloorTimezoneAssignment   
	{
		private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnForLatch;
		public CabinetLatchTimezoneAssignment(TimeZoneCollection timeZoneCollection) : base(timeZoneCollection)
		{
			Text = TelmeVan.Access.Common.ResUI.Rack_Latch_Time_Zone_Assignment;
            Width = 600;
            // The inherited grid and label are found by control name, so these keys must match the
            // names of the base dialog's controls.
            Controls[Controls.IndexOfKey("_dataGridViewElevatorAccessLevels")].Width = 560;
            Controls[Controls.IndexOfKey("label1")].Text = TelmeVan.Access.Common.ResUI.Select_the_correct_time_zone_for_each_latch_;       
		}

        public void BuildDataViewGrid()
        {
            BuildGrid();
            // set up the data grids column for the Latch Number.
            DataGridViewTextBoxColumnForEAL.HeaderText = TelmeVan.Access.Common.ResUI.Latch_Number;

            // build the latch name column
            _dataGridViewTextBoxColumnForLatch = new DataGridViewTextBoxColumn();
            _dataGridViewTextBoxColumnForLatch.HeaderText = TelmeVan.Access.Common.ResUI.Latch_Name;
            _dataGridViewTextBoxColumnForLatch.ReadOnly = true;
            _dataGridViewTextBoxColumnForLatch.Width = 250;
            
            DataGridView gridView = (DataGridView)Controls[Controls.IndexOfKey("_dataGridViewElevatorAccessLevels")];
            gridView.Columns.Insert(1, _dataGridViewTextBoxColumnForLatch);

            // The latch name column is inserted before this call, so the rows are filled with it
            // already in place.
            BuildElevatorAccessLevelGrid(CurrentElevatorACR, true);
        }

    }
}
