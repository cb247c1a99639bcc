/*
 * Turns raw controller status words into a single PointState for display. Bit flags are pulled out
 * of the point and door status values and tested in a fixed order where the first matching case
 * wins, and anything unmatched keeps the method's starting value. Door and monitor points start
 * from Secure and elevator floors from Off, while an elevator floor group returns Normal when none
 * of its points has a known status. The methods share no state, so each call depends only on its
 * arguments.
 */
using System.Collections.Generic;
using TelmeVan.Premisys;
using System;

namespace TelmeVan.Access.Common.Helper
{
    public static class PointStatusHelper
    {
        /// <summary>
        /// Looks up each point's GlobalGroup_ID in the status map and counts how many are on and
        /// off. Points with no entry are skipped, and a point listed twice is counted twice. Any on
        /// point makes the result On, otherwise it is Off. Example: map {5: false, 7: true} with
        /// points in groups 5 and 9 gives one off and no on, so Off; adding a point in group 7
        /// makes it On.
        /// </summary>
        public static PointState RetrieveElevatorFloorGroupStatus(Dictionary<int, bool> _pointStatus, List<GlobalGroupPoints> AllPoints)
        {
            PointState _currentStatus = PointState.Off;

            int onCount = 0;
            int offCount = 0;
            bool match = false;

            foreach (var point in AllPoints)
            {
                // The lookup uses the point's GlobalGroup_ID cast to int, so the map must be keyed
                // by group id rather than by the point's own id.
                if (_pointStatus.ContainsKey((int)point.GlobalGroup_ID))
                {
                    if (_pointStatus[(int)point.GlobalGroup_ID])
                        onCount++;
                    else
                        offCount++;

                    match = true;
                }
            }
            // No point had an entry in the map, which includes an empty map or an empty list, so
            // neither On nor Off is reported.
            if (!match)
            {
                return PointState.Normal;
            }

            //is one the only one is on, the elevator is on
            if (onCount == _pointStatus.Count || onCount > 0)
                _currentStatus = PointState.On;
            else if (offCount == _pointStatus.Count)
                _currentStatus = PointState.Off;

            return _currentStatus;
        }

        /// <summary>
        /// Only the exact value 3 maps to On. Every other value, including 0 and negative numbers,
        /// gives Off, and no flag bits are tested here.
        /// </summary>
        public static PointState RetrieveElevatorFloorStatus(short status)
        {
            if (status == 3)
            {
                return PointState.On;
            }
            return PointState.Off;
        }

        /// <summary>
        /// Derives a door's state from two status words. pointstatus carries the forced-open and
        /// held-open flags and their masked forms, while doorstatus carries the offline and
        /// not-attached flags. The result is checked as Offline, then Alarm, then Masked, else
        /// Secure.
        /// </summary>
        public static PointState RetrieveDoorPointStatus(short pointstatus,
            short doorstatus)
        {
            PointState _currentStatus = PointState.Secure;
            int int_doorstatus = System.Convert.ToInt32(doorstatus);
            // Keeps only the bits that are set in the SupervisoryFault value. The fault checks
            // below compare this whole field for equality rather than testing single bits.
            int int_doorstatus2 = System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & int_doorstatus;
            bool inactive =System.Convert.ToInt32(ChangeStatuses.Inactive) == int_doorstatus2;
            bool active =System.Convert.ToInt32(ChangeStatuses.Active) == int_doorstatus2;
            bool groundFault =System.Convert.ToInt32(ChangeStatuses.GroundFault) == int_doorstatus2;
            bool shortValue =System.Convert.ToInt32(ChangeStatuses.Short) == int_doorstatus2;
            bool openCircuit =System.Convert.ToInt32(ChangeStatuses.OpenCircuit) == int_doorstatus2;
            bool foreignVoltage =System.Convert.ToInt32(ChangeStatuses.ForeignVoltage) == int_doorstatus2;
            bool nonSettlingError =System.Convert.ToInt32(ChangeStatuses.NonSettlingError) == int_doorstatus2;
            bool supervisoryFault =System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) == int_doorstatus2;
            
            bool fault2 = groundFault | shortValue | openCircuit | foreignVoltage | nonSettlingError |
                          supervisoryFault;

            // Each flag test is true only when every bit of the flag is set in the status,
            // whatever other bits are also set; for example, a two-bit flag 0x30 passes against
            // status 0x31 and fails against 0x10.
            bool offline = System.Convert.ToInt32(ChangeStatuses.Offline) == (System.Convert.ToInt32(ChangeStatuses.Offline) & int_doorstatus);
            bool mask = System.Convert.ToInt32(ChangeStatuses.Mask) == (System.Convert.ToInt32(ChangeStatuses.Mask) & int_doorstatus);
            bool entryExitDelay = System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) == (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) & int_doorstatus);
            bool entryDelay = System.Convert.ToInt32(ChangeStatuses.EntryDelay) == (System.Convert.ToInt32(ChangeStatuses.EntryDelay) & int_doorstatus);
            bool notAttached = System.Convert.ToInt32(ChangeStatuses.NotAttached) == (System.Convert.ToInt32(ChangeStatuses.NotAttached) & int_doorstatus);
            int int_pointstatus = System.Convert.ToInt32(pointstatus);
            bool forcedOpenMasked = System.Convert.ToInt32(AccessPointStatusType.ForcedOpenMasked) == (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenMasked) & int_pointstatus);
            bool heldOpenMasked = System.Convert.ToInt32(AccessPointStatusType.HeldOpenMasked) == (System.Convert.ToInt32(AccessPointStatusType.HeldOpenMasked) & int_pointstatus);
            bool forcedOpenAndMasked = System.Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) == (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & int_pointstatus);
            bool heldOpenAndMasked = System.Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) == (System.Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & int_pointstatus);
            bool forcedOpen = System.Convert.ToInt32(AccessPointStatusType.ForcedOpen) == (System.Convert.ToInt32(AccessPointStatusType.ForcedOpen) & int_pointstatus);
            bool heldOpen = System.Convert.ToInt32(AccessPointStatusType.HeldOpen) == (System.Convert.ToInt32(AccessPointStatusType.HeldOpen) & int_pointstatus);
            bool unlocked = System.Convert.ToInt32(AccessPointStatusType.Unlocked) == (System.Convert.ToInt32(AccessPointStatusType.Unlocked) & int_pointstatus);
            bool heldOpenPreAlarm = System.Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) == (System.Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) & int_pointstatus);
            bool extendedHeldOpen = System.Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) == (System.Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) & int_pointstatus);
            bool exitCycleInProgress = System.Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) == (System.Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) & int_pointstatus);

            // Offline or not attached wins over everything, so a forced-open door that is offline
            // still reports Offline. An unmasked forced or held opening gives Alarm even if the
            // other opening is masked. Only after that can a masked flag, even without its open
            // flag, give Masked.
            if (offline | notAttached)
            {
                _currentStatus = PointState.Offline;
            }
            else if ((forcedOpen && !forcedOpenMasked) || (heldOpen && !heldOpenMasked))
            {
                _currentStatus = PointState.Alarm;
            }
            else if (forcedOpenMasked | heldOpenMasked)
            {
                _currentStatus = PointState.Masked;
            }

            return _currentStatus;
        }

        /// <summary>
        /// Decodes the flags the same way as RetrieveDoorPointStatus but limits the checks by type.
        /// Type 3 reads both forced and held flags like a whole door, 1 reads only the forced-open
        /// pair and 2 only the held-open pair. Any other type can only come out Offline or Secure.
        /// </summary>
        public static PointState RetrieveDoorPointStatusForAlarmPointGroup(short pointstatus,
            short doorstatus, int type)
        {
            PointState _currentStatus = PointState.Secure;
            int int_doorstatus = System.Convert.ToInt32(doorstatus);
            int int_doorstatus2 = System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & int_doorstatus;
            bool inactive = System.Convert.ToInt32(ChangeStatuses.Inactive) == int_doorstatus2;
            bool active = System.Convert.ToInt32(ChangeStatuses.Active) == int_doorstatus2;
            bool groundFault = System.Convert.ToInt32(ChangeStatuses.GroundFault) == int_doorstatus2;
            bool shortValue = System.Convert.ToInt32(ChangeStatuses.Short) == int_doorstatus2;
            bool openCircuit = System.Convert.ToInt32(ChangeStatuses.OpenCircuit) == int_doorstatus2;
            bool foreignVoltage = System.Convert.ToInt32(ChangeStatuses.ForeignVoltage) == int_doorstatus2;
            bool nonSettlingError = System.Convert.ToInt32(ChangeStatuses.NonSettlingError) == int_doorstatus2;
            bool supervisoryFault = System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) == int_doorstatus2;

            bool fault2 = groundFault | shortValue | openCircuit | foreignVoltage | nonSettlingError |
                          supervisoryFault;
            bool offline = System.Convert.ToInt32(ChangeStatuses.Offline) == (System.Convert.ToInt32(ChangeStatuses.Offline) & int_doorstatus);
            bool mask = System.Convert.ToInt32(ChangeStatuses.Mask) == (System.Convert.ToInt32(ChangeStatuses.Mask) & int_doorstatus);
            bool entryExitDelay = System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) == (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) & int_doorstatus);
            bool entryDelay = System.Convert.ToInt32(ChangeStatuses.EntryDelay) == (System.Convert.ToInt32(ChangeStatuses.EntryDelay) & int_doorstatus);
            bool notAttached = System.Convert.ToInt32(ChangeStatuses.NotAttached) == (System.Convert.ToInt32(ChangeStatuses.NotAttached) & int_doorstatus);
            int int_pointstatus = System.Convert.ToInt32(pointstatus);
            bool forcedOpenMasked = System.Convert.ToInt32(AccessPointStatusType.ForcedOpenMasked) == (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenMasked) & int_pointstatus);
            bool heldOpenMasked = System.Convert.ToInt32(AccessPointStatusType.HeldOpenMasked) == (System.Convert.ToInt32(AccessPointStatusType.HeldOpenMasked) & int_pointstatus);
            bool forcedOpenAndMasked = System.Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) == (System.Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & int_pointstatus);
            bool heldOpenAndMasked = System.Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) == (System.Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & int_pointstatus);
            bool forcedOpen = System.Convert.ToInt32(AccessPointStatusType.ForcedOpen) == (System.Convert.ToInt32(AccessPointStatusType.ForcedOpen) & int_pointstatus);
            bool heldOpen = System.Convert.ToInt32(AccessPointStatusType.HeldOpen) == (System.Convert.ToInt32(AccessPointStatusType.HeldOpen) & int_pointstatus);
            bool unlocked = System.Convert.ToInt32(AccessPointStatusType.Unlocked) == (System.Convert.ToInt32(AccessPointStatusType.Unlocked) & int_pointstatus);
            bool heldOpenPreAlarm = System.Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) == (System.Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) & int_pointstatus);
            bool extendedHeldOpen = System.Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) == (System.Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) & int_pointstatus);
            bool exitCycleInProgress = System.Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) == (System.Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) & int_pointstatus);

            bool isDoor = type == 3;
            bool isForcePoint = type == 1;
            bool isHeldPoint = type == 2;

            if (offline | notAttached)
            {
                _currentStatus = PointState.Offline;
            }
            else
            {
                // Precedence matters in these branches: & and | both bind tighter than &&. So
                // isForcePoint & forcedOpen && !forcedOpenMasked means (isForcePoint & forcedOpen)
                // && !forcedOpenMasked, and the door masked test means isDoor && (forcedOpenMasked
                // | heldOpenMasked). Example: type 2 with only ForcedOpen set stays Secure, while
                // type 3 with the same status is Alarm.
                if (isDoor && ((forcedOpen && !forcedOpenMasked) || (heldOpen && !heldOpenMasked)))
                {
                    _currentStatus = PointState.Alarm;
                }
                else if (isForcePoint & forcedOpen && !forcedOpenMasked)
                {
                    _currentStatus = PointState.Alarm;
                }
                else if (isHeldPoint & heldOpen && !heldOpenMasked)
                {
                    _currentStatus = PointState.Alarm;
                }
                else if (isDoor && forcedOpenMasked | heldOpenMasked)
                {
                    _currentStatus = PointState.Masked;
                }
                else if (isForcePoint & forcedOpenMasked)
                {
                    _currentStatus = PointState.Masked;
                }
                else if (isHeldPoint & heldOpenMasked)
                {
                    _currentStatus = PointState.Masked;
                }
            }

            return _currentStatus;
        }

        /// <summary>
        /// Derives a monitor point's state from one status word. Not attached or offline gives
        /// Offline. Otherwise the masked field decides: Inactive gives Secure and a fault bit gives
        /// Alarm, each turned to Masked when the Mask flag is set.
        /// </summary>
        public static PointState RetrieveMonitorPointStatus(short status)
        {
            PointState _currentStatus = PointState.Secure;
            int int_status = System.Convert.ToInt32(status);
            int int_doorstatus2 = System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) & int_status;
            // fault1 tests only the lowest bit of the masked field, unlike the equality checks
            // below, so it holds for any field value with that bit set.
            bool fault1 =  (1 & int_doorstatus2) == 1;
            bool inactive =System.Convert.ToInt32(ChangeStatuses.Inactive) == int_doorstatus2;
            bool fault2 = (2 & int_doorstatus2) == 2;
            bool shortValue = System.Convert.ToInt32(ChangeStatuses.Short) == int_doorstatus2;
            bool openCircuit = System.Convert.ToInt32(ChangeStatuses.OpenCircuit) == int_doorstatus2;
            bool foreignVoltage = System.Convert.ToInt32(ChangeStatuses.ForeignVoltage) == int_doorstatus2;
            bool nonSettlingError =System.Convert.ToInt32(ChangeStatuses.NonSettlingError) == int_doorstatus2;
            bool supervisoryFault =System.Convert.ToInt32(ChangeStatuses.SupervisoryFault) == int_doorstatus2;
            
            bool offline =System.Convert.ToInt32(ChangeStatuses.Offline) == (System.Convert.ToInt32(ChangeStatuses.Offline) & int_status);
            bool mask = System.Convert.ToInt32(ChangeStatuses.Mask) == (System.Convert.ToInt32(ChangeStatuses.Mask) & int_status);
            bool entryExitDelay = System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) == (System.Convert.ToInt32(ChangeStatuses.EntryExitDelay) & int_status);
            bool entryDelay = System.Convert.ToInt32(ChangeStatuses.EntryDelay) == (System.Convert.ToInt32(ChangeStatuses.EntryDelay) & int_status);
            bool notAttached = System.Convert.ToInt32(ChangeStatuses.NotAttached) == (System.Convert.ToInt32(ChangeStatuses.NotAttached) & int_status);

            // Not attached is checked before offline, but both give Offline, so their order only
            // changes which branch runs.
            if (!notAttached)
            {
                if (!offline)
                {
                    // Inactive is tested before fault1, so a field equal to Inactive never reaches
                    // the fault branch. A field that is neither Inactive nor has its lowest bit
                    // set stays Secure, even when Mask is set.
                    if (inactive)
                    {
                        _currentStatus = PointState.Secure;
                        if (mask)
                        {
                            _currentStatus = PointState.Masked;
                        }
                    }
                    else if (fault1)
                    {
                        //int_status is in fault.

                        if (mask)
                        {
                            _currentStatus = PointState.Masked;
                        }
                        else
                        {
                            _currentStatus = PointState.Alarm;
                        }
                    }
                }
                else
                {
                    _currentStatus = PointState.Offline;
                }
            }
            else
            {
                _currentStatus = PointState.Offline;
            }
            return _currentStatus;
        }
    }
}
