/*
 * Checks the guards in VelocityDGAdapter. Init and InitMixedMode are tested against connection
 * state and an unreachable database, door groups and master door groups against permission,
 * validation and connection checks, and reader groups against the server version. Tests that need
 * rights get an adapter from AdapterWithRights, which injects a DoorUtil by reflection instead of
 * calling Init.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;
using VelocityAdapter;
using VelocityAdapter.Exceptions;
using VelocityDoorGroups.Exceptions;
using VelocityDoorGroups.Utilities;
using Xunit;

namespace VelocityDoorGroups.Tests
{
    public class VelocityDGAdapterTests
    {
        [Fact]
        public void Init_refuses_a_server_that_is_not_connected_and_logs_it()
        {
            string log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Velocity_DG_Adapter_Log.txt");
            // The log is deleted first, so the text found below can only come from this Init call.
            // Flush makes the logger write to the file before it is read.
            File.Delete(log);
            var adapter = new VelocityDGAdapter();

            var ex = Assert.Throws<VelocityException>(() => adapter.Init(new VelocityServer(), "", true));

            Assert.Equal((int)VelocityException.ErrorCodes.VelocityServerNotConnected, ex.ErrorCode);
            NLog.LogManager.Flush();
            Assert.Contains("VelocityServer class instance is not connected to Velocity Server.", File.ReadAllText(log));
        }

        [Fact]
        public void Init_of_a_connected_server_opens_its_database_and_fails_when_none_answers()
        {
            // The .invalid host never resolves, so InitMixedMode is expected to fail with some
            // SqlException when it reaches the database.
            var server = new VelocityServer { IsConnected = true, SQLServer = "velocity-sql.invalid", Database = "Velocity" };

            Assert.ThrowsAny<SqlException>(() => new VelocityDGAdapter().InitMixedMode(server, "user", "pwd", "", ""));
        }

        [Fact]
        public void Door_groups_refuse_an_operator_without_rights()
        {
            // The stand-in SDK grants no right, as for an operator who has none.
            VelocityDGAdapter adapter = AdapterWithRights(ComponentSupport.GetComponentPermission(ComponentTypes.eComponentDoorGroup, 1, 1, null), true);

            // Each factory method refuses with its own code: 11007 for a door group and 11013 for
            // a master door group.
            Assert.Equal(11007, Assert.Throws<VelocityPermissionDeniedException>(() => adapter.GetNewDoorGroup()).ErrorCode);
            Assert.Equal(11013, Assert.Throws<VelocityPermissionDeniedException>(() => adapter.GetNewMasterDoorGroup()).ErrorCode);
        }

        [Fact]
        public void New_groups_need_save_and_delete_rights_and_a_stored_row()
        {
            // With only CanAddNew, a door group can be created but not saved, and deleting it
            // fails validation with 13003. The master group refuses both save and delete with
            // permission codes.
            VelocityDGAdapter adapter = AdapterWithRights(new Rights { CanAddNew = true }, true);

            var doorGroup = adapter.GetNewDoorGroup();
            Assert.Equal(11006, Assert.Throws<VelocityPermissionDeniedException>(() => doorGroup.UpdateDoorGroup()).ErrorCode);
            Assert.Equal(13003, Assert.Throws<DoorGroupValidationException>(() => doorGroup.Delete(false)).ErrorCode);

            var masterDoorGroup = adapter.GetNewMasterDoorGroup();
            Assert.Equal(11008, Assert.Throws<VelocityPermissionDeniedException>(() => masterDoorGroup.Update()).ErrorCode);
            Assert.Equal(11009, Assert.Throws<VelocityPermissionDeniedException>(() => masterDoorGroup.Delete(false)).ErrorCode);

            // With CanDelete also granted, deleting the unsaved master group gets past the rights
            // check and fails with a plain VelocityException.
            masterDoorGroup = AdapterWithRights(new Rights { CanAddNew = true, CanDelete = true }, true).GetNewMasterDoorGroup();
            Assert.Throws<VelocityException>(() => masterDoorGroup.Delete(false));
        }

        [Fact]
        public void Database_paths_refuse_once_the_server_is_disconnected()
        {
            VelocityDGAdapter adapter = AdapterWithRights(new Rights { CanAddNew = true, CanSave = true }, false);

            // The rights allow saving, yet on a disconnected server a lookup by name is refused
            // with 10003, and an update fails with the not-connected message.
            Assert.Equal(10003, Assert.Throws<VelocityAccessDeniedException>(() => adapter.GetDoorGroupByName("Lobby")).ErrorCode);
            var ex = Assert.Throws<VelocityException>(() => adapter.GetNewDoorGroup().UpdateDoorGroup());
            Assert.Equal("An error has occurred: Not connected to Velocity.", ex.Message);
        }

        [Fact]
        public void Reader_groups_are_refused_on_version_3_1_before_any_query()
        {
            VelocityDGAdapter adapter = AdapterWithRights(null, false);
            // _Version is static, so the finally block restores it and later tests do not see
            // version 3.1.
            VelocityServer._Version = VelocityVersion.GES3100;
            try
            {
                Assert.Equal("Reader Groups not supported in Velocity 3.1", Assert.Throws<VelocityException>(() => adapter.GetReaderGroups()).Message);
            }
            finally
            {
                VelocityServer._Version = default(VelocityVersion);
            }
        }

        /// <summary>
        /// Init loads the operator's rights through a database connection, which this machine lacks;
        /// the rights are put where InitOperatorPermissions would store them.
        /// </summary>
        private static VelocityDGAdapter AdapterWithRights(IComponent rights, bool bConnected)
        {
            var adapter = new VelocityDGAdapter();
            // IsConnected is set directly on the server object, which picks the connected state
            // without any login.
            var doorUtil = new DoorUtil(adapter, new VelocityServer { IsConnected = bConnected }, "", false);
            const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;
            // The door group and master door group fields both receive the same rights object,
            // which may be null.
            typeof(DoorUtil).GetField("_DoorGroupComponent", Private).SetValue(doorUtil, rights);
            typeof(DoorUtil).GetField("_MasterDoorGroupComponent", Private).SetValue(doorUtil, rights);
            // The adapter is given this DoorUtil as its _DoorFunctions.
            typeof(VelocityDGAdapter).GetField("_DoorFunctions", Private).SetValue(adapter, doorUtil);
            return adapter;
        }

        /// <summary>
        /// Implements IComponent with three settable flags that each test turns on as needed.
        /// </summary>
        private class Rights : IComponent
        {
            public bool CanSave { get; set; }
            public bool CanAddNew { get; set; }
            public bool CanDelete { get; set; }
        }
    }
}
