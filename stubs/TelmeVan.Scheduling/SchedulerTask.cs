// Stand-in for the TelmeVan client's scheduling module (TelmeVan.Scheduling): the scheduled door
// lock/unlock task that the wizard's values make, kept in the system database's ScheduledTask table.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Scheduling.UI.SchedulingWizard;
using TelmeVan.Scheduling.UI.SchedulingWizard.StepPanels;

namespace TelmeVan.Scheduling
{
    /// <summary>A task the scheduler runs at StartTime (the server's clock) on a door.</summary>
    public class BaseSchedulerTask
    {
        public short DoorId { get; set; }
        public bool Unlock { get; set; }
        public DateTime StartTime { get; set; }

        public void Insert(string connectionString)
        {
            using (var conn = new SqlConnection(connectionString))
            using (var cmd = new SqlCommand("INSERT INTO ScheduledTask (Door_ID, Unlock, StartTime) VALUES (@Door_ID, @Unlock, @StartTime)", conn))
            {
                cmd.Parameters.AddWithValue("@Door_ID", DoorId);
                cmd.Parameters.AddWithValue("@Unlock", Unlock);
                cmd.Parameters.AddWithValue("@StartTime", StartTime);
                conn.Open();
                cmd.ExecuteNonQuery();
            }
        }
    }

    public static class ConvertScheduleTasksHelper
    {
        /// <summary>
        /// The task of a door lock/unlock wizard's values: the door, lock or unlock, and the start
        /// time moved from this machine's clock to the server's by the client offset (minutes).
        /// </summary>
        public static BaseSchedulerTask FromWizardParameters(IEnumerable<WizardParameter> values)
        {
            var byKey = values.GroupBy(value => value.Key).ToDictionary(group => group.Key, group => group.Last().Value);
            return new BaseSchedulerTask
            {
                DoorId = Convert.ToInt16(byKey[DoorsListPanel.KeySelectedLinkNodeId]),
                Unlock = Convert.ToBoolean(byKey[DoorLockUnlockTasksListPanel.KeyUnlock]),
                StartTime = Convert.ToDateTime(byKey[ScheduleMainPanel.KeyStartTime]).AddMinutes(Convert.ToInt32(byKey[ScheduleMainPanel.KeyClientOffset]))
            };
        }
    }
}
