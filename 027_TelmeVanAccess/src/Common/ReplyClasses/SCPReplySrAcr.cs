/*
 * Decodes a controller's binary status reply for one access control reader into typed fields, and
 * turns those fields into display status. The raw-data constructor reads two-byte values at fixed
 * offsets and copies a 32-byte extended feature block. It then merges bit 32 of the reader's
 * stored control flags from the system database into AcrFlags. UpdateStatusIcon and
 * RetrieveStatuses each classify the door, access point and mode values with their own precedence
 * order, after IsElevator has looked up the reader configuration. The first produces a numeric
 * code that a stored procedure maps to an icon id; the second produces two localized text lines.
 * Both read the inherited _databaseStatus, so it must be set before either is called.
 */
using System.ComponentModel;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Models;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Security;
using TelmeVan.StatusMonitor;
using TelmeVan.Utility;
using TelmeVan.Utility.Collections;

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>
    /// This is a class that handles the reply from the SCP 
    /// for a status request for Software Command 407
    /// </summary>
    [System.Serializable]
    public class SCPReplySrAcr : SCPReplyStatusReportBase
    {
        /// <summary>
        /// Immutable holder for the three flags that ParseOsdpFields reads from bits 0, 1 and 2 of
        /// a single extended feature status byte.
        /// </summary>
        public class OsdpStatusField
        {
            public readonly bool SecureMode;
            public readonly bool LinkMode;
            public readonly bool Encrypted;

            public OsdpStatusField(bool secureMode, bool linkMode, bool encrypted)
            {
                this.SecureMode = secureMode;
                this.LinkMode = linkMode;
                this.Encrypted = encrypted;
            }
        }

        /// <summary>
        /// Byte offsets into the raw reply. Each field is two bytes wide and is read by
        /// BitConverter.ToInt16 in the platform's byte order, so each offset is two more than the
        /// one before. INDEX_NEXTFEATURESTATUS instead starts a 32-byte block, so a reply must hold
        /// at least 28 + 32 = 60 bytes.
        /// </summary>
        private const int INDEX_ACR_NUMBER = 0;
        private const int INDEX_ACR_MODE = 2;
        private const int INDEX_READER_STATUS = 4;
        private const int INDEX_STRIKE_STATUS = 6;
        private const int INDEX_DOOR_STATUS = 8;
        private const int INDEX_ACCESS_POINT_STATUS = 10;
        private const int INDEX_REX_0_STATUS = 12;
        private const int INDEX_REX_1_STATUS = 14;
        private const int INDEX_READER_LED_MODE = 16;
        private const int INDEX_ACR_FLAGS = 18;
        private const int INDEX_ALT_READER_TAMPER = 20;
        private const int INDEX_ACTL_FLAGS_EXTD = 22;
        private const int INDEX_NEXTFEATURETYPE = 24;
        private const int INDEX_NHARDWARETYPE = 26;
        private const int INDEX_NEXTFEATURESTATUS = 28;

        /// <summary>
        /// Values of the Mode field that DetermineStatus and RetrieveStatuses compare against by
        /// equality. Any other mode value, including the 0 set by the parameterless constructor,
        /// matches none of them.
        /// </summary>
        private const short STATUS_MODE_DISABLE = 1;
        private const short STATUS_MODE_UNLOCKED = 2;
        private const short STATUS_MODE_LOCKED = 3;

        private const short STATUS_SECURE = 1;
        private const short STATUS_ALARM = 2;
        private const short STATUS_FAULT = 3;
        private const short STATUS_DISCONNECTED = 4;
        private const short STATUS_OFFLINE = 5;
        private const short STATUS_ENTRANCE_DELAY = 6;
        private const short STATUS_EXIT_DELAY = 7;
        private const short STATUS_PENDING_ACCESS = 8;
        private const short STATUS_UNLOCKED = 9;
        private const short STATUS_LOCKED = 10;
        private const short STATUS_DISABLED = 11;
        /// <summary>
        /// Backing fields for the decoded reply. Those with public setters can be changed after
        /// construction, and the status methods read whatever is current. The extended fields and
        /// _controllerId have getters only, so only the raw-data constructor gives them values.
        /// </summary>
        private short _acrNumber;
        private short _mode;
        private short _readerStatus;
        private short _strikeStatus;
        private short _doorStatus;
        private short _accessPointStatus;
        private short _rex0Status;
        private short _rex1Status;
        private short _readerLedMode;
        private short _acrFlags;
        private short _alternateReaderTamper;
        private short _actl_flags_extd;
        private short _nExtFeatureType;
        private short _nHardwareType;
        /// <summary>
        /// Private copy of the 32-byte extended feature block. It stays null after the
        /// parameterless constructor, so ParseOsdpFields cannot run on such an instance.
        /// </summary>
        private byte[] _nExtFeatureStatus;
        /// <summary>
        /// Controller the reply belongs to, supplied by the caller rather than read from the bytes.
        /// It filters the database lookup in the constructor and is exposed as ScpId.
        /// </summary>
        private short _controllerId;

        public short AcrNumber
        {
            get
            {
                return _acrNumber;
            }
            set
            {
                _acrNumber = value;
            }
        }

        /// <summary>
        /// Compared with the STATUS_MODE_ constants, so 1, 2 and 3 are the only values that affect
        /// the derived status.
        /// </summary>
        public short Mode
        {
            get
            {
                return _mode;
            }
            set
            {
                _mode = value;
            }
        }

        /// <summary>
        /// Read by DetermineStatus for its fault, alarm and delay tests. RetrieveStatuses works
        /// from the door, access point and mode values instead.
        /// </summary>
        public short ReaderStatus
        {
            get
            {
                return _readerStatus;
            }
            set
            {
                _readerStatus = value;
            }
        }

        public short StrikeStatus
        {
            get
            {
                return _strikeStatus;
            }
            set
            {
                _strikeStatus = value;
            }
        }

        public short DoorStatus
        {
            get
            {
                return _doorStatus;
            }
            set
            {
                _doorStatus = value;
            }
        }

        public short AccessPointStatus
        {
            get
            {
                return _accessPointStatus;
            }
            set
            {
                _accessPointStatus = value;
            }
        }

        public short Rex0Status
        {
            get
            {
                return _rex0Status;
            }
            set
            {
                _rex0Status = value;
            }
        }

        public short Rex1Status
        {
            get
            {
                return _rex1Status;
            }
            set
            {
                _rex1Status = value;
            }
        }

        public short ReaderLEDMode
        {
            get
            {
                return _readerLedMode;
            }
            set
            {
                _readerLedMode = value;
            }
        }

        /// <summary>
        /// After the raw-data constructor, this can carry bit 32 even when the reply did not,
        /// because the stored control flag is merged in.
        /// </summary>
        public short AcrFlags
        {
            get
            {
                return _acrFlags;
            }
            set
            {
                _acrFlags = value;
            }
        }

        public short AlternateReaderTamper
        {
            get
            {
                return _alternateReaderTamper;
            }
            set
            {
                _alternateReaderTamper = value;
            }
        }

        public short ActlFlagsExtd
        {
            get
            {
                return _actl_flags_extd;
            }
        }

        public short NExtFeatureType
        {
            get
            {
                return _nExtFeatureType;
            }
        }

        public short NHardwareType
        {
            get
            {
                return _nHardwareType;
            }
        }

        /// <summary>
        /// Returns the internal array itself, not a copy, so a caller that changes its bytes
        /// changes what ParseOsdpFields reads.
        /// </summary>
        public byte[] NExtFeatureStatus
        {
            get
            {
                return _nExtFeatureStatus;
            }
        }

        /// <summary>
        /// The controllerId passed to the raw-data constructor, or 0 after the parameterless one.
        /// </summary>
        public short ScpId
        {
            get
            {
                return _controllerId;
            }
        }

        /// <summary>
        /// Three tab-separated lines of raw numeric values. The extended fields, the feature block
        /// and the controller id are not included.
        /// </summary>
        [Localizable(false)]
        public override string Description
        {
            get
            {
                return "\t" + "ACR Number:" + AcrNumber.ToString()
                    + "\t" + "Mode:" + Mode.ToString()
                    + "\t" + "Reader Status:" + ReaderStatus.ToString()
                    + "\t" + "Strike Status:" + StrikeStatus.ToString()
                    + System.Environment.NewLine
                    + "\t" + "Door Status:" + DoorStatus.ToString()
                    + "\t" + "Access Point Status:" + AccessPointStatus.ToString()
                    + "\t" + "Rex0 Status:" + Rex0Status.ToString()
                    + "\t" + "Rex1 Status:" + Rex1Status.ToString()
                    + System.Environment.NewLine
                    + "\t" + "LED Mode:" + ReaderLEDMode.ToString()
                    + "\t" + "ACR Flags:" + AcrFlags.ToString()
                    + "\t" + "Alternate Reader Status:" + AlternateReaderTamper.ToString();
            }
        }

        /// <summary>
        /// Sets every settable status field to zero. The extended fields keep their default values
        /// and _nExtFeatureStatus stays null.
        /// </summary>
        [Localizable(false)]
        public SCPReplySrAcr()
        {
            try
            {
                AcrNumber = 0;
                Mode = 0;
                ReaderStatus = 0;
                StrikeStatus = 0;
                DoorStatus = 0;
                AccessPointStatus = 0;
                Rex0Status = 0;
                Rex1Status = 0;
                ReaderLEDMode = 0;
                AcrFlags = 0;
                AlternateReaderTamper = 0;
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Decodes the reply and then queries the system database, so building an instance needs a
        /// reachable database. Any exception, such as a buffer shorter than 60 bytes or a failed
        /// query, is written to the trace and rethrown, so no partly built instance reaches the
        /// caller.
        /// </summary>
        [Localizable(false)]
        public SCPReplySrAcr(byte[] baRawData, short controllerId)
        {
            try
            {
                // Each ToInt16 reads the two bytes at its offset. On a little-endian host, bytes
                // 05 00 at offset 0 give AcrNumber 5.
                AcrNumber = System.BitConverter.ToInt16(baRawData, INDEX_ACR_NUMBER);
                Mode = System.BitConverter.ToInt16(baRawData, INDEX_ACR_MODE);
                ReaderStatus = 
                    System.BitConverter.ToInt16(baRawData, INDEX_READER_STATUS);
                StrikeStatus = 
                    System.BitConverter.ToInt16(baRawData, INDEX_STRIKE_STATUS);
                DoorStatus = System.BitConverter.ToInt16(baRawData, INDEX_DOOR_STATUS);
                AccessPointStatus = 
                    System.BitConverter.ToInt16(baRawData, INDEX_ACCESS_POINT_STATUS);
                Rex0Status = 
                    System.BitConverter.ToInt16(baRawData, INDEX_REX_0_STATUS);
                Rex1Status = 
                    System.BitConverter.ToInt16(baRawData, INDEX_REX_1_STATUS);
                ReaderLEDMode = 
                    System.BitConverter.ToInt16(baRawData, INDEX_READER_LED_MODE);
                AcrFlags = System.BitConverter.ToInt16(baRawData, INDEX_ACR_FLAGS);
                AlternateReaderTamper = 
                    System.BitConverter.ToInt16(baRawData, INDEX_ALT_READER_TAMPER);
                _actl_flags_extd = 
                    System.BitConverter.ToInt16(baRawData, INDEX_ACTL_FLAGS_EXTD);
                _nExtFeatureType = 
                    System.BitConverter.ToInt16(baRawData, INDEX_NEXTFEATURETYPE);
                _nHardwareType = 
                    System.BitConverter.ToInt16(baRawData, INDEX_NHARDWARETYPE);
                // The block is copied rather than referenced, so later changes to the caller's
                // buffer do not reach this instance.
                _nExtFeatureStatus = new byte[(32)];
                System.Array.Copy(
                    baRawData, 
                    INDEX_NEXTFEATURESTATUS, 
                    _nExtFeatureStatus, 
                    0, 
                    32);
                byte nextFeatureStatus = _nExtFeatureStatus[(4)];
                // Must be assigned before the query below, which filters on it.
                _controllerId = controllerId;

                // A new data context is created for each constructed reply and disposed when the
                // using block ends.
                using (var dc =new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Finds the reader by its index and controller and tests bit 32 of its control
                    // flags. When no row matches, FirstOrDefault yields 0 and the test is false.
                    // Example: stored flags 42 give 42 & 32 = 32, so the test is true.
                    var oldAccessFailureBehavior =
                        (dc.AccessControlReaders.Where(
                            acrs =>
                                acrs.Mercury_ACR_Index == this.AcrNumber &&
                                acrs.SCP_ID == this._controllerId).
                            Select(acrs => acrs.AcrControlFlags.Value).FirstOrDefault() &
                         32) ==
                        32;

                    if (oldAccessFailureBehavior)
                    {
                        // Only ever adds bit 32 and never clears it. A reply value of 5 becomes
                        // 37, and a reply that already carries bit 32 keeps it whatever the
                        // database holds.
                        this.AcrFlags |= 32;
                    }
                }
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Reads byte 4 of the feature block: bit 0 is secure mode, bit 1 link mode and bit 2
        /// encrypted. Example: a byte value of 6 gives false, true, true. Fails on an instance from
        /// the parameterless constructor, because the block is null there.
        /// </summary>
        public OsdpStatusField ParseOsdpFields()
        {
           byte statusBits= NExtFeatureStatus[4];
            bool secureMode = (statusBits & 1) != 0;
            bool linkMode = (statusBits & 2) != 0;
            bool encrypted = (statusBits & 4) != 0;

            return new OsdpStatusField(secureMode, linkMode, encrypted);
        }

        /// <summary>
        /// Runs ID_ACRRead for this reader and returns true when the first row's Reader_Cfg_ID is 4
        /// or 5, which the callers treat as an elevator. If no row comes back, readerConfig is -1
        /// and the result is false. The caller's initial readerConfig value is always overwritten.
        /// Reads _databaseStatus.DatabaseId, so the inherited status must be assigned first.
        /// </summary>
        private bool IsElevator(out short readerConfig)
        {
            bool retVal = false;
            readerConfig = -1;
            
            using (SqlConnection theCon = 
                    new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                theCon.Open();
                SqlCommand spfind = new SqlCommand("ID_ACRRead", theCon);
                spfind.CommandType = System.Data.CommandType.StoredProcedure;

                // @SCP_ID
                SqlParameter paramSCPID =
                    new SqlParameter("@SCP_ID", System.Data.SqlDbType.SmallInt);
                // @SCP_ID is sent as SQL NULL, so the reader is identified only by @ACR_ID.
                paramSCPID.IsNullable = true;
                paramSCPID.Value = System.DBNull.Value;
                spfind.Parameters.Add(paramSCPID);

                // @ACR_ID                
                SqlParameter paramACRID =
                    new SqlParameter("@ACR_ID", System.Data.SqlDbType.SmallInt);
                // Identifies the reader by its database id, not by its index on the controller.
                // The conversion throws if the id does not fit in a short.
                paramACRID.SetShort(System.Convert.ToInt16(_databaseStatus.DatabaseId));
                spfind.Parameters.Add(paramACRID);

                using (SqlDataReader readResult = spfind.ExecuteReader())
                {                    
                    // Only the first row is examined; any further rows are ignored.
                    if (readResult.Read())
                    {                        
                        readerConfig = readResult["Reader_Cfg_ID"].GetShort();

                        if (readerConfig == 4
                            || readerConfig == 5)
                        {
                            retVal = true;
                        }
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// This method determines the current status based on Door Status, Reader Status, Access Point Status, and Mode
        /// </summary>
        private short DetermineStatus()
        {
            // Checks run in a fixed priority and the first match wins: offline, fault, alarm,
            // entry delay, exit delay, exit cycle, disabled, locked, unlocked, normal door, then
            // masked open. If none match, 0 is returned. Example: an offline door gives 5 even in
            // locked mode, and a normal door in locked mode gives 10 rather than 1.
            short determinedStatus = 0;
            #region Determine doorStatus bool values
            // Flag tests compare the masked bits with the mask itself, so every bit of the mask
            // must be set. Condition tests instead mask with ChangeStatuses.SupervisoryFault and
            // compare the result with a single code.
            int currentDoorStatus = System.Convert.ToInt32(_doorStatus);

            //                    Off-Line      Alarm       Fault
            bool DoorOffLine = (System.Convert.ToInt32(ChangeStatuses.Offline) == 
                (System.Convert.ToInt32(ChangeStatuses.Offline) & currentDoorStatus));
            bool DoorAlarm = ((System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) &
                                  currentDoorStatus) == System.Convert.ToInt32(ChangeStatuses.Active));
            bool DoorNormal =
                (System.Convert.ToInt32(ChangeStatuses.Inactive) ==
                    (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus));
            bool DoorFault =
                (System.Convert.ToInt32(ChangeStatuses.GroundFault) ==
                    (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus));
            // Uses an ordered comparison rather than equality. Any masked condition value greater
            // than GroundFault counts toward the alarm branch, so the numeric order of the
            // ChangeStatuses members matters here.
            bool DoorNotNormalOrOffLine =
                (System.Convert.ToInt32(ChangeStatuses.GroundFault) <
                    (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus));
            bool DoorMask = (System.Convert.ToInt32(ChangeStatuses.Mask) == 
                (System.Convert.ToInt32(ChangeStatuses.Mask) & currentDoorStatus));
            bool DoorExitDelay = (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) == 
                (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) & currentDoorStatus));
            bool DoorEntryDelay = (System.Convert.ToInt32(ChangeStatuses.EntryDelay) == 
                (System.Convert.ToInt32(ChangeStatuses.EntryDelay) & currentDoorStatus));
            bool NotAttached =
                (System.Convert.ToInt32(ChangeStatuses.NotAttached) ==
                    (System.Convert.ToInt32(ChangeStatuses.NotAttached) & currentDoorStatus));
            #endregion Determine doorStatus bool values

            #region Determine Reader bool values
            // The reader flags use the same masks and comparisons as the door flags, applied to
            // the reader status word.
            int currentReaderStatus = System.Convert.ToInt32(_readerStatus);

            //                     Off-Line     Alarm       Fault
            bool ReaderOffLine = (System.Convert.ToInt32(ChangeStatuses.Offline) == 
                    (System.Convert.ToInt32(ChangeStatuses.Offline) & currentReaderStatus));
            
            bool ReaderAlarm = ((System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) &
                                     currentReaderStatus) == System.Convert.ToInt32(ChangeStatuses.Active));
            
            bool ReaderNormal = ((System.Convert.ToInt32(ChangeStatuses.Inactive) ==
                                      (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentReaderStatus)));

            bool ReaderFault = ((System.Convert.ToInt32(ChangeStatuses.GroundFault) ==
                                     (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentReaderStatus)));
            bool ReaderNotNormalOrOffLine =
                (System.Convert.ToInt32(ChangeStatuses.GroundFault) <
                    (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentReaderStatus));
            bool ReaderMask = (System.Convert.ToInt32(ChangeStatuses.Mask) == 
                (System.Convert.ToInt32(ChangeStatuses.Mask) & currentReaderStatus));
            bool ReaderExitDelay = (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) == 
                (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) & currentReaderStatus));
            bool ReaderEntryDelay = (System.Convert.ToInt32(ChangeStatuses.EntryDelay) == 
                (System.Convert.ToInt32(ChangeStatuses.EntryDelay) & currentReaderStatus));
            bool NotAttachedReader =
                (System.Convert.ToInt32(ChangeStatuses.NotAttached) ==
                    (System.Convert.ToInt32(ChangeStatuses.NotAttached) & currentReaderStatus));
            #endregion Determine Reader bool values

            #region Determine Access Point bool values
            int currentAccessPointStatus = System.Convert.ToInt32(_accessPointStatus);

            // Each test requires every bit of its AccessPointStatusType value to be set. A
            // combined value therefore matches only when all of its component bits are present.
            bool AccessPointForcedOpenAndMask = (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) ==
                (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & currentAccessPointStatus));
            
            bool AccessPointHeldOpenAndMask = (System.Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) ==
                (System.Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & currentAccessPointStatus));

            bool AccessPointForcedOpen = (System.Convert.ToInt32(AccessPointStatusType.ForcedOpen) ==
                (System.Convert.ToInt32(AccessPointStatusType.ForcedOpen) & currentAccessPointStatus));
            
            bool AccessPointHeldOpen = (System.Convert.ToInt32(AccessPointStatusType.HeldOpen) ==
                (System.Convert.ToInt32(AccessPointStatusType.HeldOpen) & currentAccessPointStatus));

            bool AccessPointUnlocked = (System.Convert.ToInt32(AccessPointStatusType.Unlocked) ==
                (System.Convert.ToInt32(AccessPointStatusType.Unlocked) & currentAccessPointStatus));

            bool AccessPointHeldOpenPreAlarm = (System.Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) ==
                (System.Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) & currentAccessPointStatus));

            bool AccessPointExtendedHeldOpen = (System.Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) ==
                (System.Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) & currentAccessPointStatus));

            bool AccessPointExitCycle = (System.Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) ==
                (System.Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) & currentAccessPointStatus));
            #endregion Determine Access Point bool values

            #region Determine Mode bool values
            // Mode is compared by exact value, not by bits.
            bool Unlocked = (_mode == STATUS_MODE_UNLOCKED);
            bool Locked = (_mode == STATUS_MODE_LOCKED);
            bool Disabled = (_mode == STATUS_MODE_DISABLE);
            #endregion Determine Mode bool values

            #region DetermineFinalStatus
            // A door that is offline outranks every other condition, including reader faults and
            // an unlocked mode.
            if (DoorOffLine)
            {
                determinedStatus = STATUS_OFFLINE;
            }
            else if (DoorFault
                     || ReaderFault)
            {
                // Only a masked condition exactly equal to GroundFault takes this branch. Values
                // above GroundFault are handled by the alarm branch that follows.
                determinedStatus = STATUS_FAULT;
            }
            else if (DoorNotNormalOrOffLine || ReaderNotNormalOrOffLine
                     || (AccessPointForcedOpen && !AccessPointForcedOpenAndMask)
                     || (AccessPointHeldOpen && !AccessPointHeldOpenAndMask)
                     || (AccessPointHeldOpenPreAlarm))
            {   
                // Forced open and held open count as an alarm only when the matching
                // masked-combination bits are not all set. Held-open pre-alarm counts as an alarm
                // regardless of masking.
                determinedStatus = STATUS_ALARM;
            }
            else if ((DoorEntryDelay || ReaderEntryDelay))
            {
                // Entry delay is tested before exit delay, so when both tests hold, entrance delay
                // is reported.
                determinedStatus = STATUS_ENTRANCE_DELAY;
            }
            else if ((DoorExitDelay || ReaderExitDelay))
            {
                determinedStatus = STATUS_EXIT_DELAY;
            }
            else if (AccessPointExitCycle)
            {
                // An exit cycle reaches this branch only when there is no fault, alarm or delay,
                // and it outranks every mode check.
                determinedStatus = STATUS_PENDING_ACCESS;
            }
            else if (Disabled)
            {
                determinedStatus = STATUS_DISABLED;
            }
            else if (Locked)
            {
                determinedStatus = STATUS_LOCKED;
            }
            else if (Unlocked || AccessPointUnlocked)
            {
                // Locked mode is tested first, so an unlocked access point bit under locked mode
                // still gives the locked code.
                determinedStatus = STATUS_UNLOCKED;
            }
            else if (DoorNormal)
            {
                determinedStatus = STATUS_SECURE;
            }
            else if (AccessPointHeldOpenAndMask && AccessPointHeldOpen || AccessPointForcedOpen && AccessPointForcedOpenAndMask)
            { // presents itself as a secure
                // Masked forced-open or held-open states skip the alarm branch and end up here as
                // secure, but only when the door is not reported normal.
                determinedStatus = STATUS_SECURE;
            }
            #endregion DetermineFinalStatus

            return determinedStatus;
        }

        /// <summary>
        /// Builds the ID_Status_407 call keyed by the ACR number but does not run it. Execution and
        /// disposal are left to the caller, which also supplies the connection.
        /// </summary>
        public override System.Data.SqlClient.SqlCommand 
            CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            System.Data.SqlClient.SqlCommand retVal;

            retVal = new System.Data.SqlClient.SqlCommand(
                "ID_Status_407", connection);
            retVal.CommandType = System.Data.CommandType.StoredProcedure;

            // @Source_ID
            System.Data.SqlClient.SqlParameter paramSourceID =
                new System.Data.SqlClient.SqlParameter(
                    "@Source_ID", 
                    System.Data.SqlDbType.SmallInt);
            // The reader index from the reply is sent here, not the database id that IsElevator
            // uses.
            paramSourceID.SetShort(_acrNumber);
            retVal.Parameters.Add(paramSourceID);

            return retVal;
        }

        /// <summary>
        /// Uses two connections in turn: one inside IsElevator, then one here for
        /// ID_StatusIconRead_4xx. That procedure takes the report type and the code from
        /// DetermineStatus and returns an icon id, which is stored in _databaseStatus.StatusIcon.
        /// </summary>
        public override void UpdateStatusIcon()
        {
            short readerConfig = -32768;
            bool bIsElevator = IsElevator(out readerConfig);
            short determinedStatus = DetermineStatus();

            using (SqlConnection connection =
                new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {

                connection.Open();

                // Stays Door unless IsElevator found configuration 4 or 5.
                StatusReportType statusReportType = StatusReportType.Door;
                if (bIsElevator)
                {
                    statusReportType = StatusReportType.Elevator;
                }

                System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand(
                    "ID_StatusIconRead_4xx", connection);
                command.CommandType = System.Data.CommandType.StoredProcedure;

                System.Data.SqlClient.SqlParameter paramStatusReportType =
                    new System.Data.SqlClient.SqlParameter(
                        "@StatusReportType_ID", System.Data.SqlDbType.SmallInt);
                paramStatusReportType.SetShort(
                    System.Convert.ToInt16(statusReportType));
                command.Parameters.Add(paramStatusReportType);

                System.Data.SqlClient.SqlParameter param =
                    new System.Data.SqlClient.SqlParameter(
                        "@CodeDeterminedStatus", System.Data.SqlDbType.SmallInt);
                param.SetShort(determinedStatus);
                command.Parameters.Add(param);

                System.Data.SqlClient.SqlParameter parameterForOutput =
                    new System.Data.SqlClient.SqlParameter("@StatusIconId", System.Data.SqlDbType.SmallInt);
                // An output parameter, so its Value is filled only once ExecuteNonQuery has run.
                parameterForOutput.Direction = System.Data.ParameterDirection.Output;
                command.Parameters.Add(parameterForOutput);

                command.ExecuteNonQuery();

                _databaseStatus.StatusIcon = parameterForOutput.Value.GetShort();
            }
        }

        //This method determines the devie status message
        public override void RetrieveStatuses(
            DatabaseIdStatus databaseStatus, out string statusOne, out string statusTwo)
        {
            // Both outputs start empty. statusTwo stays empty unless a branch below sets it, as
            // happens for offline and fault.
            statusOne = string.Empty;
            statusTwo = string.Empty;
            #region Determine doorStatus bool values
            // Door condition codes are matched exactly after masking with
            // ChangeStatuses.SupervisoryFault. Any one of the six fault-type codes makes DoorFault
            // true.
            int currentDoorStatus = System.Convert.ToInt32(_doorStatus);
            var statusNA =
                System.Convert.ToInt32(ChangeStatuses.Inactive) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus);
            var statusActive =
                System.Convert.ToInt32(ChangeStatuses.Active) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus);
            var statusFault =
                System.Convert.ToInt32(ChangeStatuses.GroundFault) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus);
            var statusShort =
                System.Convert.ToInt32(ChangeStatuses.Short) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus);
            var statusOpenCirc =
                System.Convert.ToInt32(ChangeStatuses.OpenCircuit) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus);
            var statusForeignVolt =
                System.Convert.ToInt32(ChangeStatuses.ForeignVoltage) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus);
            var statusNonSettlingErr =
                System.Convert.ToInt32(ChangeStatuses.NonSettlingError) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus);
            // Matches when the masked bits equal the whole mask. This test and the five codes
            // above it feed DoorFault.
            var statusIncorrectSupResponse =
                System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentDoorStatus);


            //                    Fault
            bool DoorFault = statusFault
                             || statusShort
                             || statusOpenCirc
                             || statusForeignVolt
                             || statusNonSettlingErr
                             || statusIncorrectSupResponse;
            //                     Offline
            bool DoorOffLine = (System.Convert.ToInt32(ChangeStatuses.Offline) == 
                (System.Convert.ToInt32(ChangeStatuses.Offline) & currentDoorStatus));
            bool DoorMask = (System.Convert.ToInt32(ChangeStatuses.Mask) == 
                (System.Convert.ToInt32(ChangeStatuses.Mask) & currentDoorStatus));
            bool DoorExitDelay = (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) == 
                (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) & currentDoorStatus));
            bool DoorEntryDelay = (System.Convert.ToInt32(ChangeStatuses.EntryDelay) == 
                (System.Convert.ToInt32(ChangeStatuses.EntryDelay) & currentDoorStatus));
            bool NotAttached =
                (System.Convert.ToInt32(ChangeStatuses.NotAttached) ==
                    (System.Convert.ToInt32(ChangeStatuses.NotAttached) & currentDoorStatus));
            #endregion Determine doorStatus bool values

            #region Determine Strike bool values
            int currentStrikeStatus = System.Convert.ToInt32(_strikeStatus);
            bool StrikeNormal = (System.Convert.ToInt32(ChangeStatuses.Inactive) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentStrikeStatus));
            bool StrikeActive = (System.Convert.ToInt32(ChangeStatuses.Active) ==
                (System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentStrikeStatus));
            bool StrikeOffLine = (System.Convert.ToInt32(ChangeStatuses.Offline) == 
                (System.Convert.ToInt32(ChangeStatuses.Offline) & currentStrikeStatus));
            #endregion Determine Strike bool values

            #region Determine Access Point bool values
            int currentAccessPointStatus = System.Convert.ToInt32(_accessPointStatus);
            // Unlike DetermineStatus, the masked second line here depends on ForcedOpenMasked and
            // HeldOpenMasked rather than on the AndMasked values.
            bool AccessPointForcedOpenMasked = (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenMasked) == 
                (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenMasked) & currentAccessPointStatus));
            bool AccessPointHeldOpenMasked = (System.Convert.ToInt32(AccessPointStatusType.HeldOpenMasked) == 
                (System.Convert.ToInt32(AccessPointStatusType.HeldOpenMasked) & currentAccessPointStatus));
            bool AccessPointForcedOpenAndMask = (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) ==
                (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & currentAccessPointStatus));
            bool AccessPointHeldOpenAndMask = (System.Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) ==
                (System.Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & currentAccessPointStatus));
            bool AccessPointForcedOpen = (System.Convert.ToInt32(AccessPointStatusType.ForcedOpen) ==
                (System.Convert.ToInt32(AccessPointStatusType.ForcedOpen) & currentAccessPointStatus));
            bool AccessPointHeldOpen = (System.Convert.ToInt32(AccessPointStatusType.HeldOpen) ==
                (System.Convert.ToInt32(AccessPointStatusType.HeldOpen) & currentAccessPointStatus));
            bool AccessPointUnlocked = (System.Convert.ToInt32(AccessPointStatusType.Unlocked) ==
                (System.Convert.ToInt32(AccessPointStatusType.Unlocked) & currentAccessPointStatus));

            bool AccessPointHeldOpenPreAlarm = (System.Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) ==
                (System.Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) & currentAccessPointStatus));
            bool AccessPointExtendedHeldOpen = (System.Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) ==
                (System.Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) & currentAccessPointStatus));
            bool AccessPointExitCycle = (System.Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) ==
                (System.Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) & currentAccessPointStatus));
            #endregion Determine Access Point bool values

            #region Determine Mode bool values
            bool ModeUnlocked = (_mode == STATUS_MODE_UNLOCKED);
            bool ModeDisabled = (_mode == STATUS_MODE_DISABLE);
            #endregion Determine Mode bool values

            short readerConfig = -32768; // dummy value
            // Called before any branch is chosen, so every call makes a database round trip, even
            // when offline or fault decides the result.
            bool bIsElevator = IsElevator(out readerConfig);

            #region DetermineFinalStatuses
            // Priority order: offline, fault, forced open, held open, unlocked mode, then the
            // elevator or door fallbacks. Locked mode has no branch of its own and reaches the
            // fallbacks.
            if (DoorOffLine)
            {
                statusOne = ResUI.StatusOffline;
            }
            else if (DoorFault)
            {
                statusOne = ResUI.StatusFaultCondition;
            }
            else if (AccessPointForcedOpen)
            {
                statusOne = ResUI.StatusAcrForcedOpen;
                // Masking only adds a second line; the forced-open text is still the first line.
                if (AccessPointForcedOpenMasked)
                {
                    statusTwo = ResUI.StatusMasked;
                }
            }
            else if (AccessPointHeldOpen)
            {
                statusOne = ResUI.StatusAcrHeldOpen;
                if (AccessPointHeldOpenMasked)
                {
                    statusTwo = ResUI.StatusMasked;
                }
            }
            else if (ModeUnlocked)
            {
                statusOne = ResUI.StatusAcrUnlocked;
                statusTwo = ResUI.StatusNormal;
            }
            else
            { 
                // Elevators ignore the door condition. An exit cycle reads as open; otherwise the
                // result is disabled mode, or locked with a normal second line.
                if (bIsElevator)
                {
                    if (AccessPointExitCycle)
                    {
                        statusOne = ResUI.StatusOpen;
                    }
                    else if (ModeDisabled)
                    {
                        statusOne = ResUI.StatusAcrDisabled;
                    }
                    else
                    {
                        statusOne = ResUI.StatusAcrLocked;
                        statusTwo = ResUI.StatusNormal;
                    }
                }
                else if (statusActive)
                {
	                // For doors, an active condition is tested before the mode. Example: a masked
	                // door value equal to Active in mode 1 shows open, not disabled.
	                statusOne = ResUI.StatusOpen;
                }
                else if (ModeDisabled)
                {
	                statusOne = ResUI.StatusAcrDisabled;
                }
                else
                {
	                statusOne = ResUI.StatusAcrLocked;
            	
	                // Forced-open and held-open states were handled by earlier branches, so here
	                // the masked bits alone only change the second line.
	                if (AccessPointHeldOpenMasked || AccessPointForcedOpenMasked)
	                {
		                statusTwo = ResUI.StatusMasked;
	                }
	                else
	                {
		                statusTwo = ResUI.StatusNormal;
	                }
                }
            }
            #endregion DetermineFinalStatuses
        }
    }
}
