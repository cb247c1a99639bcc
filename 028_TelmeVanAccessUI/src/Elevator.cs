using System.Collections.Generic;
using System.ComponentModel;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// An elevator: a reader (ACR) whose strike outputs are the relays of its floors.
    /// </summary>
    public class Elevator : ACR
    {
        public Elevator() : base() { }

        public Elevator(LinkNode linkNode) : base(linkNode) { }

        public Elevator(int databaseId, object parent) : base(databaseId, parent) { }

        public Elevator(int databaseId) : this(databaseId, null) { }

        public Elevator(int databaseId, int mercuryIndex, object parent) : base(databaseId, mercuryIndex, parent) { }

        public Elevator(int databaseId, int scpId, int mercuryIndex, int readerConfigurationId, int pairedAcrId, int readerSioId, int readerId, int strikeSioId, int strikeOutputId, int strikeMinimumTime, int strikeMaximumTime, int strikeModeId, int doorSioId, int doorInputId, int doorHoldOpenTime, int rex0SioId, int rex0InputId, int rex1SioId, int rex1InputId, int alternateReaderSioId, int alternateReaderId, int alternateReaderConfigurationId, int cardDataFormatFlag, int antiPassbackModeId, int antiPassbackAreaInId, int antiPassbackAreaToId, int acrControlFlags, int offlineModeId, int defaultModeId, int ledModeId, int preHeldOpenAlarm, int antiPassbackDelay, int adaDoorStrikeTime, int adaDoorHoldOpenTime, int rexTimeZoneMask, int rexTimeZoneLast, int readerFlags, object parent)
            : base(databaseId, scpId, mercuryIndex, readerConfigurationId, pairedAcrId, readerSioId, readerId, strikeSioId, strikeOutputId, strikeMinimumTime, strikeMaximumTime, strikeModeId, doorSioId, doorInputId, doorHoldOpenTime, rex0SioId, rex0InputId, rex1SioId, rex1InputId, alternateReaderSioId, alternateReaderId, alternateReaderConfigurationId, cardDataFormatFlag, antiPassbackModeId, antiPassbackAreaInId, antiPassbackAreaToId, acrControlFlags, offlineModeId, defaultModeId, ledModeId, preHeldOpenAlarm, antiPassbackDelay, adaDoorStrikeTime, adaDoorHoldOpenTime, rexTimeZoneMask, rexTimeZoneLast, readerFlags, parent)
        {
        }

        /// <summary>The relay (output) of each floor, in floor order, as a rack's reader sets them up.</summary>
        public List<int> Outputs { get; set; }

        /// <summary>Per floor (zero-based relay) the time zone of the standard, offline and facility-code schedules.</summary>
        public Dictionary<short, short> TimeZonesStandard { get; set; }

        public Dictionary<short, short> TimeZonesOffline { get; set; }

        public Dictionary<short, short> TimeZonesFacilityCode { get; set; }

        /// <summary>Updates the elevator's reader record alone, as a rack does for its readers.</summary>
        public void BaseUpdate()
        {
            base.Update();
        }

        /// <summary>
        /// An elevator is edited in the reader dialog of doors.
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            var dialog = new DoorProperties(this, isEditMode);
            isEditMode = true;
            return dialog;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new ElevatorActions(this, methods);
        }

        [Localizable(false)]
        public override void UpdateNameBasedOnIoBoard(string sioName, int pointIndex)
        {
            // Point index is zero-based and the elevator number one-based.
            Name = string.Format("{0} Elevator {1}", sioName, (pointIndex + 1).ToString());
            if (Link != null)
            {
                Link.Name = Name;
            }
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            return Security.SecurityPermissionHelper.UserHasComponentPermissionForElevator(_nodeId, permissionType);
        }
    }
}
