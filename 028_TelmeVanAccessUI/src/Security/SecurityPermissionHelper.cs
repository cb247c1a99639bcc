/*
 * Decides whether the current user may see or change an access-control object and the objects it
 * links to, and builds a DataView that hides table rows the user may not view. Each component
 * check reads the object's record, then asks GroupSecurity.UserHasObjectPermission about each
 * linked id under that linked object's type name. It ANDs the answers into one flag and skips
 * later checks once the flag turns false. Null ids and ids of -1 mean "no link" and are not
 * checked. Several checks call one another: door-or-elevator and trigger checks hand off to the
 * door and elevator walks, a door follows its paired door once, and the rack check reuses the
 * monitor point check. CreateFilteredView runs the object check for each row, adds the matching
 * component check for the type names it recognises, and turns each denied id into a RowFilter
 * clause.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Text;
using System.Threading;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Security
{
    using GlobalGroup = TelmeVan.Premisys.GlobalGroup;
    /// <summary>
    /// Class for managing application permissions
    /// </summary>
    public static class SecurityPermissionHelper
    {
        /// <summary>
        /// Joins the RowFilter clauses built in CreateFilteredView. Its length is also used to cut
        /// the trailing joiner off the finished filter, so the leading and trailing spaces must
        /// stay; changing the text without keeping the trim in step would leave a broken or
        /// truncated filter expression.
        /// </summary>
        private const string FILTER_AND = " AND ";

        #region User component permission helpers

        /// <summary>
        /// Verifies the user has permission in the Sio's component tree
        /// </summary>
        /// <param name="databaseId">SIO's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all SIO components</returns>
        public static bool UserHasComponentPermissionForSio(int databaseId, AccessPermissionType permissionType)
        {
            // Starts as granted and only narrows. First the SIO's three linked SIO references are
            // checked as SIO objects, then each enumerated input, output and reader under its own
            // type name. Every block is guarded by if (permission) and each loop breaks on the
            // first denial, so nothing more is queried after a failure. Example: if
            // NumOfSioNextOut is 4 and the user lacks SIO permission on id 4, no input, output or
            // reader is asked about. An SIO with no links and no points yields true.
            bool permission = true;
            // The type names are computed once and passed to GroupSecurity as the object-type key.
            // The key is the full name from Type.ToString of whichever Input, Output, Reader and
            // SIO types these identifiers resolve to under the using directives at the top. It
            // need not be the Premisys record types that are enumerated below.
            string sioTypeName = typeof(SIO).ToString();
            string inputTypeName = typeof(Input).ToString();
            string outputTypeName = typeof(Output).ToString();
            string readerTypeName = typeof(Reader).ToString();

            // The int id is narrowed to short for Read. An int outside the short range wraps to a
            // different value, so the id must already fit in a short. The record is dereferenced
            // below without a null test, so the id must name an existing SIO.
            Premisys.SIO sio = Premisys.SIO.Read((short)databaseId);

            // This first guard is true at this point because permission was just set. It keeps
            // every block in the same shape, so blocks can be reordered or added without changing
            // the early-exit behaviour.
            if (permission)
            {
                // A linked SIO counts only when the nullable id has a value and that value is not
                // -1. Both null and -1 mean no link and make no GroupSecurity call.
                if (sio.NumOfSioNextIn.HasValue)
                {
                    if (sio.NumOfSioNextIn.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            sio.NumOfSioNextIn.Value,
                            sioTypeName,
                            permissionType);
                    }
                }
            }

            // The outgoing SIO link is checked under the same SIO type name, and only while the
            // earlier checks have all passed.
            if (permission)
            {
                if (sio.NumOfSioNextOut.HasValue)
                {
                    if (sio.NumOfSioNextOut.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            sio.NumOfSioNextOut.Value,
                            sioTypeName,
                            permissionType);
                    }
                }
            }

            // The reader-side SIO link is the last of the three SIO references. Like the two
            // above, it is checked as an SIO and not as a reader.
            if (permission)
            {
                if (sio.NumOfSioNextRdr.HasValue)
                {
                    if (sio.NumOfSioNextRdr.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            sio.NumOfSioNextRdr.Value,
                            sioTypeName,
                            permissionType);
                    }
                }
            }

            // Inputs are checked in the order EnumerateInputs yields them. The break stops at the
            // first denied input, so later inputs are never queried.
            if (permission)
            {
                foreach (InputPoint inputPoint in sio.EnumerateInputs())
                {
                    permission &= GroupSecurity.UserHasObjectPermission(
                        inputPoint.Input_ID,
                        inputTypeName,
                        permissionType);

                    if (!permission)
                    {
                        break;
                    }
                }
            }

            // Outputs follow the same pattern as inputs, each checked under the Output type name
            // by its Output_ID.
            if (permission)
            {
                foreach (OutputPoint outputPoint in sio.EnumerateOutputs())
                {
                    permission &= GroupSecurity.UserHasObjectPermission(
                        outputPoint.Output_ID,
                        outputTypeName,
                        permissionType);

                    if (!permission)
                    {
                        break;
                    }
                }
            }

            if (permission)
            {
                // The loop iterates Premisys.Reader records, but each Reader_ID is checked under
                // the reader type name computed above, not under the Premisys record type.
                foreach (Premisys.Reader reader in sio.EnumerateReaders())
                {
                    permission &= GroupSecurity.UserHasObjectPermission(
                        reader.Reader_ID,
                        readerTypeName,
                        permissionType);

                    if (!permission)
                    {
                        break;
                    }
                }
            }

            // True only when every present SIO link, input, output and reader passed, including
            // the case where the SIO has none of them.
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the time zone component tree
        /// </summary>
        /// <param name="databaseId">Timezone's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all Timezone components</returns>
        public static bool UserHasComponentPermissionForTimeZone(int databaseId, AccessPermissionType permissionType)
        {
            // Only the time zone's intervals are checked here, each as a TimeInterval object. The
            // time zone's own permission is not queried; CreateFilteredView checks it before
            // calling this method. A time zone with no intervals yields true.
            bool permission = true;

            // Unlike most reads in this class, TimeZone.Read takes the int id directly without
            // narrowing to short. The record is used without a null test, so the id must name an
            // existing time zone.
            Premisys.TimeZone timeZone = Premisys.TimeZone.Read(databaseId);
            foreach (TimeZoneInterval timeZoneInterval in timeZone.Intervals)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    timeZoneInterval.Interval_ID,
                    typeof(TimeInterval).ToString(),
                    permissionType);

                // The first denied interval ends the loop, so at most one failing GroupSecurity
                // call is made.
                if (!permission)
                {
                    break;
                }
            }

            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the door or elevator's component tree
        /// </summary>
        /// <param name="databaseId">ACR database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has component permission for the Door</returns>
        public static bool UserHasComponentPermissionForDoorOrElevator(int databaseId, AccessPermissionType permissionType)
        {
            // If no ACR record exists for the id, no check runs and the method returns true. A
            // missing record is therefore not treated as a denial.
            bool permission = true;

            //Figure out if the ACR is a door or an elevator type
            AccessControlReader acr = AccessControlReader.Read((short)databaseId);
            if (acr != null)
            {
                // IsDoor chooses the branch from the record's ACR_ID. The type permission is then
                // checked against databaseId, so the two ids are expected to match.
                bool isDoor = AccessControlReader.IsDoor(acr.ACR_ID);

                if (isDoor)
                {
                    // A door is checked first as a Door object. Its components are walked only if
                    // that passes, with isPairCheck false so that its paired door is followed
                    // once.
                    permission &= GroupSecurity.UserHasObjectPermission(
                        databaseId,
                        typeof(Door).ToString(),
                        permissionType);

                    if (permission)
                    {
                        permission &= UserHasComponentPermissionForDoor(
                            databaseId,
                            permissionType,
                            false);
                    }
                }
                else
                {
                    // Anything IsDoor rejects is treated as an elevator: it is checked as an
                    // Elevator object, and then its inputs, output, reader and enabled card
                    // formats are walked.
                    permission &= GroupSecurity.UserHasObjectPermission(
                        databaseId,
                        typeof(Elevator).ToString(),
                        permissionType);

                    if (permission)
                    {
                        permission &= UserHasComponentPermissionForElevator(
                            databaseId,
                            permissionType);
                    }
                }
            }

            // The result is true when the ACR is missing, or when both the object check and its
            // component walk passed.
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the Door's component tree
        /// </summary>
        /// <param name="databaseId">Door's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <param name="isPairCheck">true if we are checking the other acr
        /// of the pair during this whole process</param>
        /// <returns>True if the user has access for all Door components</returns>
        public static bool UserHasComponentPermissionForDoor(int databaseId, AccessPermissionType permissionType, bool isPairCheck)
        {
            // Walks the door's linked parts in a fixed order: REX0 and REX1 inputs, Door_Input_ID,
            // strike output, reader, paired door, the two anti-passback areas, and then the card
            // formats enabled on this door. Each block runs only while permission is still true,
            // so the first denial skips all later checks.
            bool permission = true;
            // The pair is checked under this Door type name, and the anti-passback areas under the
            // AccessArea type name. The card formats use CardFormat, and the inputs, outputs and
            // reader use their own type names.
            string doorTypeName = typeof(Door).ToString();
            string inputTypeName = typeof(Input).ToString();
            string outputTypeName = typeof(Output).ToString();
            string readerTypeName = typeof(Reader).ToString();
            string cardFormatTypeName = typeof(CardFormat).ToString();
            string antipassbackAreaTypeName = typeof(AccessArea).ToString();

            // The record is used without a null test, so the id must name an existing ACR.
            // SCP_ID.Value is also read further down, so the door must belong to an SCP.
            AccessControlReader door = AccessControlReader.Read((short)databaseId);

            if (permission)
            {
                // Each REX input is skipped when it is null or -1. Otherwise it is checked as an
                // Input object.
                if (door.REX0_Input_ID.HasValue)
                {
                    if (door.REX0_Input_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            door.REX0_Input_ID.Value,
                            inputTypeName,
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                if (door.REX1_Input_ID.HasValue)
                {
                    if (door.REX1_Input_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            door.REX1_Input_ID.Value,
                            inputTypeName,
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                // The door's own input link is checked under the same Input type name as the REX
                // inputs.
                if (door.Door_Input_ID.HasValue)
                {
                    if (door.Door_Input_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            door.Door_Input_ID.Value,
                            inputTypeName,
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                // The strike output is the only output this method checks, and it uses the Output
                // type name.
                if (door.Strike_Output_ID.HasValue)
                {
                    if (door.Strike_Output_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            door.Strike_Output_ID.Value,
                            outputTypeName,
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                // The reader link is checked as a Reader object. The reader's own components are
                // not walked here.
                if (door.Reader_Reader_ID.HasValue)
                {
                    if (door.Reader_Reader_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            door.Reader_Reader_ID.Value,
                            readerTypeName,
                            permissionType);
                    }
                }
            }

            //Check the other door in the pair
            if (permission)
            {
                if (door.Pair_ACR_ID.HasValue)
                {
                    //We don't want to recurse infinitely here...
                    if ((door.Pair_ACR_ID.Value != -1) && (!isPairCheck))
                    {
                        // The pair is first checked as a Door. Its components are then walked with
                        // isPairCheck true, so the pair's own Pair_ACR_ID block is skipped and the
                        // recursion stops at depth one. Example: door 10 paired with door 11
                        // checks 11's inputs, output, reader, areas and card formats, but not 11's
                        // link back to 10.
                        permission &= GroupSecurity.UserHasObjectPermission(
                            door.Pair_ACR_ID.Value,
                            doorTypeName,
                            permissionType);

                        if (permission)
                        {
                            permission &= UserHasComponentPermissionForDoor(
                                door.Pair_ACR_ID.Value,
                                permissionType,
                                true);
                        }
                    }
                }
            }

            if (permission)
            {
                // The anti-passback "in" and "to" areas are both checked as AccessArea objects. A
                // null or -1 area id adds no check.
                if (door.Anti_Passback_Area_In_ID.HasValue)
                {
                    if (door.Anti_Passback_Area_In_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            door.Anti_Passback_Area_In_ID.Value,
                            antipassbackAreaTypeName,
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                if (door.Anti_Passback_Area_to_ID.HasValue)
                {
                    if (door.Anti_Passback_Area_to_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            door.Anti_Passback_Area_to_ID.Value,
                            antipassbackAreaTypeName,
                            permissionType);
                    }
                }
            }


            // The count stored under the CFMT lookup key sizes the mask tables that
            // LoadCardDataMasks fills. cardFormatMask holds one mask per card-format index and is
            // indexed by each SCP card format's Mercury_CardFormat_Index below. The card-format
            // checks run even after an earlier denial, although a false result cannot be turned
            // back to true.
            int cardFormatCount = Lookup.ReadMaxCount("CFMT");
            ACR.CardFormatMask[] cardFormatMask;
            ACR.CardFormatMask[] cancelCardFormatMask;
            ACR.CardFormatCancelMask[] cardFormatCancelMask;
            ACR.CardFormatCancelMask[] cancelCardFormatCancelMask;

            // The four arrays are out parameters filled in one call. Only cardFormatMask takes
            // part in the test below.
            ACR.LoadCardDataMasks(
                        out cardFormatMask,
                        out cancelCardFormatMask,
                        out cardFormatCancelMask,
                        out cancelCardFormatCancelMask,
                        cardFormatCount);

            //Now find all card formats for this door and check permission for each one

            //Get scp so we can get list of scpcardformats.
            foreach (Premisys.SCPCardFormat sCPCardFormat in Premisys.SCP.SCPCardFormats(door.SCP_ID.Value))
            {
                // A card format counts as enabled on this door when every bit of its mask is also
                // set in CDFormatFlag, that is, when mask == (mask & flag). Example: mask 4
                // (binary 100) with flag 5 (101) gives 4 & 5 = 4, so the format is checked. With
                // flag 3 (011) the result is 0, not 4, so it is skipped. A zero mask passes for
                // any flag. SCP formats whose index has no value are skipped.
                if ((sCPCardFormat.Mercury_CardFormat_Index.HasValue) &&
                    (Convert.ToInt32(cardFormatMask[sCPCardFormat.Mercury_CardFormat_Index.Value]) ==
                    (Convert.ToInt32(cardFormatMask[sCPCardFormat.Mercury_CardFormat_Index.Value]) & door.CDFormatFlag)))
                {
                    // An enabled format whose CardFormat_ID is null or -1 adds nothing. The first
                    // denied format ends the loop.
                    if (sCPCardFormat.CardFormat_ID.HasValue)
                    {
                        if (sCPCardFormat.CardFormat_ID.Value != -1)
                        {
                            permission &= GroupSecurity.UserHasObjectPermission(
                                sCPCardFormat.CardFormat_ID.Value,
                                cardFormatTypeName,
                                permissionType);

                            if (!permission)
                            {
                                break;
                            }
                        }
                    }
                }
            }

            // True only when every present link and every enabled card format passed. A door with
            // no links and no enabled formats yields true.
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission for the elevator's component tree
        /// </summary>
        /// <param name="databaseId">Elevator's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all Elevator components</returns>
        public static bool UserHasComponentPermissionForElevator(int databaseId, AccessPermissionType permissionType)
        {
            // Uses the same scheme as the door walk but covers only Door_Input_ID,
            // Strike_Output_ID, Reader_Reader_ID and the enabled card formats. No REX inputs, pair
            // or anti-passback areas are checked for an elevator.
            bool permission = true;

            string elevatorTypeName = typeof(Elevator).ToString();
            string inputTypeName = typeof(Input).ToString();
            string outputTypeName = typeof(Output).ToString();
            string readerTypeName = typeof(Reader).ToString();
            string cardFormatTypeName = typeof(CardFormat).ToString();

            // The record is used without a null test, and elevator.SCP_ID.Value is read below, so
            // the id must name an existing ACR that belongs to an SCP.
            AccessControlReader elevator = AccessControlReader.Read((short)databaseId);
            if (permission)
            {
                // The input link is checked as an Input object only when it has a value other than
                // -1.
                if (elevator.Door_Input_ID.HasValue)
                {
                    if (elevator.Door_Input_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            elevator.Door_Input_ID.Value,
                            inputTypeName,
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                // The strike output is checked under the Output type name when it is set.
                if (elevator.Strike_Output_ID.HasValue)
                {
                    if (elevator.Strike_Output_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            elevator.Strike_Output_ID.Value,
                            outputTypeName,
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                // The reader link is checked as a Reader object. The reader's own parts are not
                // walked.
                if (elevator.Reader_Reader_ID.HasValue)
                {
                    if (elevator.Reader_Reader_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            elevator.Reader_Reader_ID.Value,
                            readerTypeName,
                            permissionType);
                    }
                }
            }

            // Mask loading matches the door walk: the CFMT count sizes the arrays, and
            // cardFormatMask is indexed by each SCP format's index.
            int cardFormatCount = Lookup.ReadMaxCount("CFMT");
            ACR.CardFormatMask[] cardFormatMask;
            ACR.CardFormatMask[] cancelCardFormatMask;
            ACR.CardFormatCancelMask[] cardFormatCancelMask;
            ACR.CardFormatCancelMask[] cancelCardFormatCancelMask;

            ACR.LoadCardDataMasks(
                        out cardFormatMask,
                        out cancelCardFormatMask,
                        out cardFormatCancelMask,
                        out cancelCardFormatCancelMask,
                        cardFormatCount);

            //Now find all card formats for this elevator and check permission for each one
            //Get scp so we can get list of scpcardformats.
            foreach (Premisys.SCPCardFormat sCPCardFormat in Premisys.SCP.SCPCardFormats(elevator.SCP_ID.Value))
            {
                // Uses the same enabled test as for doors, mask == (mask & CDFormatFlag). Only
                // formats whose bits are all present in the elevator's flag are checked.
                if ((sCPCardFormat.Mercury_CardFormat_Index.HasValue) &&
                    (Convert.ToInt32(cardFormatMask[sCPCardFormat.Mercury_CardFormat_Index.Value]) ==
                    (Convert.ToInt32(cardFormatMask[sCPCardFormat.Mercury_CardFormat_Index.Value]) & elevator.CDFormatFlag)))
                {
                    // Enabled formats without a CardFormat_ID, or with -1, are skipped. A denial
                    // breaks the loop.
                    if (sCPCardFormat.CardFormat_ID.HasValue)
                    {
                        if (sCPCardFormat.CardFormat_ID.Value != -1)
                        {
                            permission &= GroupSecurity.UserHasObjectPermission(
                                sCPCardFormat.CardFormat_ID.Value,
                                cardFormatTypeName,
                                permissionType);

                            if (!permission)
                            {
                                break;
                            }
                        }
                    }
                }
            }

            // True when every present link and every enabled card format passed, including when
            // there are none.
            return permission;
        }

        /// <summary>
        /// Verify the user has permission for the rack in the cabinet configuration
        /// </summary>
        /// <param name="databaseId">Cabinet's NS_Node id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for the cabinet and its components (rack)</returns>
        public static bool UserHasComponentPermissionForRack(int databaseId, AccessPermissionType permissionType)
        {
            // Checks the cabinet's readers, elevator floor outputs, lock and monitor-point nodes,
            // and its neighbouring cabinets. Each step runs only while permission is still true.
            // The cabinet itself is not queried here.
            bool permission = true;
            string cabinetTypeName = typeof(Objects.Cabinet).ToString();
            string outputTypeName = typeof(Output).ToString();

            Objects.Cabinet cabinet = new Objects.Cabinet(databaseId, null);
            // Both Read and ReadCabinetLinks run before any property is tested, because every
            // check below depends on the loaded cabinet state.
            cabinet.Read();
            cabinet.ReadCabinetLinks();
            // Each reader delegates to its own UserHasComponentPermission, which is a member of
            // the reader object and not of this class. A null reader means no reader on that side
            // and is skipped.
            if (cabinet.FrontReader != null)
            {
                permission &= cabinet.FrontReader.UserHasComponentPermission(permissionType);
            }
            if (permission && cabinet.BackReader != null)
            {
                permission &= cabinet.BackReader.UserHasComponentPermission(permissionType);
            }
            // An elevator floor is checked only through its Output_ID, as an Output object. A null
            // floor, a null Output_ID or -1 skips the check.
            if (permission && cabinet.FrontElevatorFloor != null &&
                cabinet.FrontElevatorFloor.Output_ID != null &&
                cabinet.FrontElevatorFloor.Output_ID != -1)
            {
                permission &= GroupSecurity.UserHasObjectPermission(cabinet.FrontElevatorFloor.Output_ID.Value,
                    outputTypeName, permissionType);
            }
            if (permission && cabinet.BackElevatorFloor != null &&
                cabinet.BackElevatorFloor.Output_ID != null &&
                cabinet.BackElevatorFloor.Output_ID != -1)
            {
                permission &= GroupSecurity.UserHasObjectPermission(cabinet.BackElevatorFloor.Output_ID.Value,
                    outputTypeName, permissionType);
            }
            // Each lock, DPI and monitor-point node id uses -1 for "none". A set id is passed to
            // UserHasComponentPermissionForMonitorPoint, which checks only that point's input; the
            // monitor point object itself is not asked about. A point whose record cannot be read
            // adds no denial.
            if (permission && cabinet.FrontMechLockNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.FrontMechLockNodeId, permissionType);
            }
            if (permission && cabinet.FrontElecLockNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.FrontElecLockNodeId, permissionType);
            }
            if (permission && cabinet.FrontDpiNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.FrontDpiNodeId, permissionType);
            }
            if (permission && cabinet.BackMechLockNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.BackMechLockNodeId, permissionType);
            }
            if (permission && cabinet.BackElecLockNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.BackElecLockNodeId, permissionType);
            }
            if (permission && cabinet.BackDpiNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.BackDpiNodeId, permissionType);
            }
            if (permission && cabinet.TopMonitorPointNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.TopMonitorPointNodeId, permissionType);
            }
            if (permission && cabinet.LeftMonitorPointNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.LeftMonitorPointNodeId, permissionType);
            }
            if (permission && cabinet.RightMonitorPointNodeId != -1)
            {
                permission &= UserHasComponentPermissionForMonitorPoint(
                    cabinet.RightMonitorPointNodeId, permissionType);
            }
            // Neighbouring cabinets are checked as Cabinet objects by Node_ID only. Their own
            // components are not walked, so a row of linked cabinets is not followed from one to
            // the next.
            if (permission && cabinet.RightCabinetLink != null)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    cabinet.RightCabinetLink.Node_ID, cabinetTypeName, permissionType);
            }
            if (permission && cabinet.LeftCabinetLink != null)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    cabinet.LeftCabinetLink.Node_ID, cabinetTypeName, permissionType);
            }
            // True when every present reader, floor output, monitor-point input and neighbour
            // passed.
            return permission;
        }


        /// <summary>
        /// Verifies the user has permission in the EngageLock's component tree
        /// </summary>
        /// <param name="databaseId">EngageLock's database id</param>
        /// <param name="namespaceId">EngageLock's namespace id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all EngageLock  components</returns>
        public static bool UserHasComponentPermissionForNdeLock(int databaseId, short namespaceId, AccessPermissionType permissionType)
        {
            // Works in two phases. First it checks the lock's own object permission under the type
            // that the namespace id selects. It then checks the holidays and time zones taken from
            // a lock object of that class. Every exit before the end returns false.
            AccessControlReader eg = AccessControlReader.Read((short)databaseId);

            // Returns false when the ACR record is missing, or when the user lacks permission for
            // the type paired with namespaceId. Each namespace value appears in one clause only,
            // and the && skips non-matching clauses, so at most one GroupSecurity call is made. A
            // namespace id not listed matches no clause and passes this test. The switch below
            // then leaves NdeLock null, and the method returns false.
            if (eg == null ||
                (namespaceId == 170 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(EngageLock).ToString(),
                permissionType)) ||
                (namespaceId == 182 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(LinkedEngageLockNde).ToString(),
                permissionType)) ||
                (namespaceId == 183 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(UnlinkedEngageLockNde).ToString(),
                permissionType)) ||
                (namespaceId == 184 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(LinkedEngageLockSc).ToString(),
                permissionType)) ||
                (namespaceId == 185 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(UnlinkedEngageLockSc).ToString(),
                permissionType)) ||
                (namespaceId == 186 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(LinkedEngageLockLe).ToString(),
                permissionType)) ||
                (namespaceId == 187 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(UnlinkedEngageLockLe).ToString(),
                permissionType)) ||
                (namespaceId == 209 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(EngageRmruLock).ToString(),
                permissionType)) ||
                (namespaceId == 210 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(LinkedEngageLockRmru).ToString(),
                permissionType)) ||
                (namespaceId == 211 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(UnlinkedEngageLockRmru).ToString(),
                permissionType)) ||
                (namespaceId == 212 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(LinkedEngageLockCte).ToString(),
                permissionType)) ||
                (namespaceId == 213 && !GroupSecurity.UserHasObjectPermission(
                databaseId,
                typeof(UnlinkedEngageLockCte).ToString(),
                permissionType)))
            {
                return false;
            }

            EngageLock NdeLock = null;

            // Builds the lock object of the class that matches the namespace id, using the same
            // id-to-type pairs as the test above. The cases are listed in a different order, but
            // each id maps to the same class.
            switch (namespaceId)
            {
                case 170:
                    NdeLock = new EngageLock(databaseId);
                    break;
                case 182:
                    NdeLock = new LinkedEngageLockNde(databaseId);
                    break;
                case 183:
                    NdeLock = new UnlinkedEngageLockNde(databaseId);
                    break;
                case 184:
                    NdeLock = new LinkedEngageLockSc(databaseId);
                    break;
                case 186:
                    NdeLock = new LinkedEngageLockLe(databaseId);
                    break;
                case 185:
                    NdeLock = new UnlinkedEngageLockSc(databaseId);
                    break;
                case 187:
                    NdeLock = new UnlinkedEngageLockLe(databaseId);
                    break;
                case 209:
                    NdeLock = new EngageRmruLock(databaseId);
                    break;
                case 211:
                    NdeLock = new UnlinkedEngageLockRmru(databaseId);
                    break;
                case 210:
                    NdeLock = new LinkedEngageLockRmru(databaseId);
                    break;
                case 213:
                    NdeLock = new UnlinkedEngageLockCte(databaseId);
                    break;
                case 212:
                    NdeLock = new LinkedEngageLockCte(databaseId);
                    break;

            }

            // This is reached only with a namespace id the switch does not list, because every
            // listed case assigns a newly constructed lock.
            if (NdeLock == null)
            {
                return false;
            }

            // Any holiday node the user cannot access under NdeHoliday denies the whole lock. Any
            // stops at the first such id.
            if (NdeLock.HolidayNodeIds.Any(s => !GroupSecurity.UserHasObjectPermission(s, typeof(NdeHoliday).ToString(), permissionType)))
            {
                return false;
            }

            // Time zone ids come from two sources: the lock's auto-unlock time zones, and the
            // values of its access-group assignments read from the EngageLock cache by the lock's
            // Node_ID. Duplicates are removed so each id is checked once. Example: auto-unlock ids
            // {3, 5} and assignment values {5, 7} give {3, 5, 7}, which means three checks instead
            // of four.
            List<short> accessGroups = NdeLock.AutoUnlockTimezoneIds.ToList();

            accessGroups.AddRange(EngageLock.Cache.GetAccessGroupAssignments(NdeLock.Node_ID).Values);

            accessGroups = accessGroups.Distinct().ToList();

            // Every collected id is checked under the NdeTimeZone type name. The first denied id
            // returns false.
            if (accessGroups.Any(s => !GroupSecurity.UserHasObjectPermission(s, typeof(NdeTimeZone).ToString(), permissionType)))
            {
                return false;
            }

            // True only after the type check, every holiday and every time zone id have passed.
            return true;
        }

        /// <summary>
        /// Verifies the user has permission in the Gateway's component tree
        /// </summary>
        /// <param name="databaseId">Gateway's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all Gateway components</returns>
        public static bool UserHasComponentPermissionForGateway(int databaseId, AccessPermissionType permissionType)
        {
            // The gateway object is built before its own permission is tested. Its
            // CurrentLinkedDevices are enumerated only after the gateway itself passes.
            Gateway gateway = new Gateway(databaseId);

            if (!GroupSecurity.UserHasObjectPermission(
                            databaseId,
                            typeof(Gateway).ToString(),
                            permissionType))
            {
                return false;
            }

            foreach (EngageDeviceInfo device in gateway.CurrentLinkedDevices)
            {
                // Devices with namespace id -1 or ACR id -1 are skipped. Each linked lock is
                // checked for View whatever permissionType was passed in, so managing a gateway
                // needs only view rights on its locks. A namespace value that matches no clause is
                // not checked.
                if (device.NamespaceId != -1 && device.AcrId != -1)
                {
                    if ((device.NamespaceId == NameSpaceIdEnum.NdeLock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(EngageLock).ToString(),
                            AccessPermissionType.View)) ||
                        (device.NamespaceId == NameSpaceIdEnum.LinkedNdeLock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(LinkedEngageLockNde).ToString(),
                            AccessPermissionType.View))||
                        (device.NamespaceId == NameSpaceIdEnum.UnlinkedNdeLock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(UnlinkedEngageLockNde).ToString(),
                            AccessPermissionType.View)) ||
                        (device.NamespaceId == NameSpaceIdEnum.LinkedSchlageControl && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(LinkedEngageLockSc).ToString(),
                            AccessPermissionType.View)) ||
                        (device.NamespaceId == NameSpaceIdEnum.LinkedLELock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(LinkedEngageLockLe).ToString(),
                            AccessPermissionType.View)) ||
                        (device.NamespaceId == NameSpaceIdEnum.UnlinkedSchlageControl && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(UnlinkedEngageLockSc).ToString(),
                            AccessPermissionType.View))||
                        (device.NamespaceId == NameSpaceIdEnum.UnlinkedLELock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(UnlinkedEngageLockLe).ToString(),
                            AccessPermissionType.View)) ||
                        (device.NamespaceId == NameSpaceIdEnum.LinkedRmruLock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(LinkedEngageLockRmru).ToString(),
                            AccessPermissionType.View)) ||
                        (device.NamespaceId == NameSpaceIdEnum.UnlinkedRmruLock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(UnlinkedEngageLockRmru).ToString(),
                            AccessPermissionType.View)) ||
                        (device.NamespaceId == NameSpaceIdEnum.LinkedCteLock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(LinkedEngageLockCte).ToString(),
                            AccessPermissionType.View)) ||
                         (device.NamespaceId == NameSpaceIdEnum.UnlinkedCteLock && !GroupSecurity.UserHasObjectPermission(
                            device.AcrId,
                            typeof(UnlinkedEngageLockCte).ToString(),
                            AccessPermissionType.View)
                        ))
                    {
                        // The first device the user may not view ends the check with false.
                        return false;
                    }
                }
            }


            // A gateway the user may access, with no linked devices or only skipped ones, yields
            // true.
            return true;
        }

        /// <summary>
        /// Verifies the user has permission in the Door group's component tree
        /// </summary>
        /// <param name="databaseId">Door's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all Door Group components</returns>
        public static bool UserHasComponentPermissionForDoorGroup(int databaseId, AccessPermissionType permissionType)
        {
            // Each member node of the Doors global group is checked as a Door object only. The
            // doors' own components are not walked, and the group's own permission is not queried
            // here. An empty group yields true.
            bool permission = true;

            // The id is narrowed to short, and the group is read as a Doors group. Its Children
            // list supplies the node ids that are checked.
            List<Node> nodes = TelmeVan.Premisys.GlobalGroup.Read((short)databaseId,
                TelmeVan.Premisys.GlobalGroupType.Doors).Children;

            foreach (Node node in nodes)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    node.Node_ID,
                    typeof(Door).ToString(),
                    permissionType);

                if (!permission)
                {
                    break;
                }
            }
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the Elevator's component tree
        /// </summary>
        /// <param name="databaseId">Elevator's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all Elevator components</returns>
        public static bool UserHasComponentPermissionForElevatorGroup(int databaseId, AccessPermissionType permissionType)
        {
            // Elevator group members are checked as Elevator objects only, one GroupSecurity call
            // per member until the first denial. An empty group yields true.
            bool permission = true;

            List<Node> nodes = TelmeVan.Premisys.GlobalGroup.Read((short)databaseId,
                TelmeVan.Premisys.GlobalGroupType.Elevators).Children;

            foreach (Node node in nodes)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    node.Node_ID,
                    typeof(Elevator).ToString(),
                    permissionType);

                if (!permission)
                {
                    break;
                }
            }
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the Monitor Point's component tree
        /// </summary>
        /// <param name="databaseId">MonitorPoint's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all MonitorPoint components</returns>
        public static bool UserHasComponentPermissionForMonitorPoint(int databaseId, AccessPermissionType permissionType)
        {
            // Checks only the monitor point's linked input, as an Input object. The monitor point
            // itself is checked by callers such as CreateFilteredView and the alarm point group
            // check.
            bool permission = true;

            Premisys.MonitorPoint monitorPoint = Premisys.MonitorPoint.Read((short)databaseId);
            // Sometimes this happens after a node is deleted while in use:
            if (monitorPoint != null)
            {
                // When the record is missing the guard above skips everything, so a missing
                // monitor point yields true and does not deny a parent such as a cabinet.
                if (permission)
                {
                    if (monitorPoint.Input_ID.HasValue)
                    {
                        if (monitorPoint.Input_ID.Value != -1)
                        {
                            permission &= GroupSecurity.UserHasObjectPermission(
                                monitorPoint.Input_ID.Value,
                                typeof(Input).ToString(),
                                permissionType);
                        }
                    }
                }
            }

            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the Monitor Point global group's component tree
        /// </summary>
        /// <param name="databaseId">MonitorPoint's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all Monitor Points</returns>
        public static bool UserHasComponentPermissionForGlobalGroupMonitorPoint(int databaseId, AccessPermissionType permissionType)
        {
            // Members of a MonitorPoints global group are checked as MonitorPoint objects. Their
            // inputs are not walked. An empty group yields true.
            bool permission = true;

            List<Node> nodes = TelmeVan.Premisys.GlobalGroup.Read((short)databaseId,
                TelmeVan.Premisys.GlobalGroupType.MonitorPoints).Children;

            foreach (Node node in nodes)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    node.Node_ID,
                    typeof(MonitorPoint).ToString(),
                    permissionType);

                if (!permission)
                {
                    break;
                }
            }
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the Control Point's component tree
        /// </summary>
        /// <param name="databaseId">ControlPoint's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all ControlPoint components</returns>
        public static bool UserHasComponentPermissionForControlPoint(int databaseId, AccessPermissionType permissionType)
        {
            // Mirrors the monitor point check for outputs: only a set Output_ID, not -1, is
            // checked as an Output. A missing control point record yields true.
            bool permission = true;

            Premisys.ControlPoint controlPoint = Premisys.ControlPoint.Read((short)databaseId);
            if (controlPoint != null)
            {
                if (permission)
                {
                    if (controlPoint.Output_ID.HasValue)
                    {
                        if (controlPoint.Output_ID.Value != -1)
                        {
                            permission &= GroupSecurity.UserHasObjectPermission(
                                controlPoint.Output_ID.Value,
                                typeof(Output).ToString(),
                                permissionType);
                        }
                    }
                }
            }

            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the Control Point global group's component tree
        /// </summary>
        /// <param name="databaseId">ControlPoint's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all Control Points</returns>
        public static bool UserHasComponentPermissionForGlobalGroupControlPoint(int databaseId, AccessPermissionType permissionType)
        {
            // Members of a ControlPoints global group are checked as ControlPoint objects. The
            // loop stops at the first denial.
            bool permission = true;
            GlobalGroup globalGroup = GlobalGroup.Read((short)databaseId,
                GlobalGroupType.ControlPoints);

            foreach (Node node in globalGroup.Children)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    node.Node_ID,
                    typeof(ControlPoint).ToString(),
                    permissionType);

                if (!permission)
                {
                    break;
                }
            }
            return permission;
        }


        /// <summary>
        /// Verifies the user has permission in the ElevatorFloor Point global group's component tree
        /// </summary>
        /// <param name="databaseId">ElevatorFloor's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all ElevatorFloors</returns>
        public static bool UserHasComponentPermissionForGlobalGroupElevatorFloorPoint(int databaseId, AccessPermissionType permissionType)
        {
            // Members of an ElevatorFloors global group are checked as ElevatorFloor objects.
            // Their outputs are not walked here.
            bool permission = true;
            GlobalGroup globalGroup = GlobalGroup.Read((short)databaseId,
                GlobalGroupType.ElevatorFloors);

            foreach (Node node in globalGroup.Children)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    node.Node_ID,
                    typeof(ElevatorFloor).ToString(),
                    permissionType);

                if (!permission)
                {
                    break;
                }
            }
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the Alarm Point Group's component tree
        /// </summary>
        /// <param name="databaseId">AlarmPointGroup's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all AlarmPointGroup components</returns>
        public static bool UserHasComponentPermissionForAlarmPointGroup(int databaseId, AccessPermissionType permissionType)
        {
            // Members are checked under Door when their namespace id equals NameSpaceIdEnum.Door,
            // and under MonitorPoint otherwise, so any member kind other than a door is treated as
            // a monitor point. Components of the members are not walked.
            bool permission = true;

            GlobalGroup alarmPointGroup = GlobalGroup.Read((short)databaseId,
                GlobalGroupType.AlarmPoints);

            List<Node> nodes = alarmPointGroup.Children;

            foreach (Node node in nodes)
            {
                //NameSpace id of 70 indicates a door.
                if (node.NameSpace_ID == NameSpaceIdEnum.Door)
                {
                    permission &= GroupSecurity.UserHasObjectPermission(
                        node.Node_ID,
                        typeof(Door).ToString(),
                        permissionType);
                }
                else
                {
                    permission &= GroupSecurity.UserHasObjectPermission(
                        node.Node_ID,
                        typeof(MonitorPoint).ToString(),
                        permissionType);
                }
                // The first denied member ends the loop, whichever of the two type names it was
                // checked under.
                if (!permission)
                {
                    break;
                }
            }

            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in the SCP's component tree
        /// </summary>
        /// <param name="databaseId">SCPs's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all SCP components</returns>
        public static bool UserHasComponentPermissionForController(int databaseId, AccessPermissionType permissionType)
        {
            // Checks the SCP's card database link and each holiday assigned to the SCP. The record
            // is read with the int id and used without a null test, so the id must name an
            // existing SCP.
            bool permission = true;

            TelmeVan.Premisys.SCP scp = Premisys.SCP.Read(databaseId);

            if (permission)
            {
                // The card database is checked as a CardDatabase object only when the id is set
                // and not -1.
                if (scp.CardDataBase_ID.HasValue)
                {
                    if (scp.CardDataBase_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            scp.CardDataBase_ID.Value,
                            typeof(CardDatabase).ToString(),
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                // Holidays with no Holiday_ID, or with -1, are skipped. The first denied holiday
                // breaks the loop.
                foreach (TelmeVan.Premisys.SCPHoliday scpHoliday in scp.SCPHolidays())
                {
                    if (scpHoliday.Holiday_ID.HasValue)
                    {
                        if (scpHoliday.Holiday_ID.Value != -1)
                        {
                            permission &= GroupSecurity.UserHasObjectPermission(
                                scpHoliday.Holiday_ID.Value,
                                typeof(Holiday).ToString(),
                                permissionType);

                            if (!permission)
                            {
                                break;
                            }
                        }
                    }
                }
            }

            return permission;
        }

        /// <summary>
        /// Verifies the user has permission for the access group
        /// </summary>
        /// <param name="databaseId">Access group's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for the access group</returns>
        public static bool UserHasComponentPermissionForAccessGroup(int databaseId, AccessPermissionType permissionType)
        {
            // Only the access group itself is checked, under AccessGroupGlobal. Its members are
            // not walked. Starting from true and ANDing gives the same answer as returning the
            // call directly.
            bool permission = true;
            permission &= GroupSecurity.UserHasObjectPermission(databaseId, typeof(AccessGroupGlobal).ToString(), permissionType);
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in this objects' component tree
        /// </summary>
        /// <param name="databaseId">Object's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all components</returns>
        public static bool UserHasComponentPermissionForGlobalTriggerAction(int databaseId, AccessPermissionType permissionType)
        {
            // The action's target id is Argument2, and SCPActionType_ID chooses the type it is
            // checked as. An action with no type, no Argument2, or Argument2 equal to -1 is
            // granted without any check, and so is any action type the switch does not list.
            bool permission = true;
            // The record is used without a null test, so the id must name an existing global
            // action.
            GlobalAction action = GlobalAction.Read((short)databaseId);

            if ((action.SCPActionType_ID.HasValue) && (action.Argument2.HasValue) && (action.Argument2.Value != -1))
            {
                int objId = action.Argument2.Value;
                switch ((ActionTypes)action.SCPActionType_ID.Value)
                {
                    // The monitor point action types check the target only as a MonitorPoint
                    // object. Its input is not walked.
                    case ActionTypes.MonitorPointEnable:
                    case ActionTypes.MonitorPointDisable:
                    case ActionTypes.MonitorPointActivateAccessModeAlarmGuardMode:
                    case ActionTypes.MonitorPointActivateAlarmGuardMode:
                        permission &= GroupSecurity.UserHasObjectPermission(
                            objId,
                            typeof(MonitorPoint).ToString(),
                            permissionType);
                        break;

                    // Every control point action type checks the target as a ControlPoint object.
                    // Its output is not walked.
                    case ActionTypes.ControlPointActivate:
                    case ActionTypes.ControlPointDeactivate:
                    case ActionTypes.ControlPointPulse:
                    case ActionTypes.ControlPointLatch:
                    case ActionTypes.ControlPointValve:
                    case ActionTypes.ControlPointReturn:
                        permission &= GroupSecurity.UserHasObjectPermission(
                            objId,
                            typeof(ControlPoint).ToString(),
                            permissionType);
                        break;

                    // ACR actions and elevator programming go through the door-or-elevator check.
                    // That check chooses Door or Elevator by IsDoor and walks the components, and
                    // it grants when the ACR record is missing.
                    case ActionTypes.AcrPulseTimedDeactivation:
                    case ActionTypes.AcrActivateLatchLock:
                    case ActionTypes.AcrActivateTimedLock:
                    case ActionTypes.AcrActivateNoDelayUnlock:
                    case ActionTypes.AcrInhibitDoorHeld:
                    case ActionTypes.ElevatorProg:
                        permission &= UserHasComponentPermissionForDoorOrElevator(
                            objId,
                            permissionType);
                        break;

                    case ActionTypes.RunTriggerProcedure:
                        {
                            // The procedure named by Argument2 is checked as a TriggerProcedure.
                            // Its action groups are not walked here.
                            permission &= GroupSecurity.UserHasObjectPermission(
                            objId,
                            typeof(TelmeVan.AccessUI.Objects.Global.TriggerProcedure).ToString(),
                            permissionType);

                            //This is a manaul trigger procedure, we need to
                            //validate the manual action group id as well
                            if (((action.Argument3.HasValue) && (action.Argument3.Value != -1)))
                            {
                                int manualActionGroupId = action.Argument3.Value;
                                //Make sure we have permission for the manual action group as well
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    manualActionGroupId,
                                    typeof(TelmeVan.AccessUI.Objects.Global.TriggerActionGroup).ToString(),
                                    permissionType);
                            }
                        }
                        break;

                    case ActionTypes.TimeZoneActivate:
                    case ActionTypes.TimeZoneDeactivate:
                        permission &= GroupSecurity.UserHasObjectPermission(
                            objId,
                            typeof(TimeZone).ToString(),
                            permissionType);
                        break;

                    // An anti-passback level action checks its area as an AccessArea object.
                    case ActionTypes.ApbAreaSetLevel:
                        permission &= GroupSecurity.UserHasObjectPermission(
                            objId,
                            typeof(AccessArea).ToString(),
                            permissionType);
                        break;

                    // Enabling or disabling an alarm point group checks the group object only, not
                    // its member doors and monitor points.
                    case ActionTypes.AlarmPointGroupEnable:
                    case ActionTypes.AlarmPointGroupDisable:
                        permission &= GroupSecurity.UserHasObjectPermission(
                            objId,
                            typeof(TelmeVan.AccessUI.Objects.Global.AlarmPointGroup).ToString(),
                            permissionType);
                        break;

                    case ActionTypes.Building:
                        permission &= GroupSecurity.UserHasObjectPermission(
                            objId,
                            typeof(TelmeVan.AccessUI.Objects.Global.Building).ToString(),
                            permissionType);
                        break;

				
                    // For online lock actions, the target's node namespace decides the type name.
                    // The query looks for a node whose Node_ID equals the target and whose
                    // namespace is one of the four listed. The switch then maps that namespace to
                    // its linked-lock class.
                    case ActionTypes.OnlineLockDriveOpen:
                    case ActionTypes.OnlineLockLock:
                    case ActionTypes.OnlineLockUnlock:
                        List<short> onlineLockNamespaces = new List<short>
                        {
                             182, 186,
                             210, 212
                        };

                        string typeName = null;

                        // A data context is opened on the system database connection string for
                        // this one query. It is disposed by the using block before the permission
                        // check runs.
                        using (PremisysDataContext db = new PremisysDataContext(
                            AppContext.One.Settings.SystemDBConnStr))
                        {
                            // SingleOrDefault gives the default value when no node matches, and
                            // that value hits no case below. It throws if more than one matching
                            // node exists.
                            var nsId = (from n in db.Nodes
                                        where n.Node_ID == objId &&
                                        onlineLockNamespaces.Contains(n.NameSpace_ID)
                                        select n.NameSpace_ID).SingleOrDefault();

                            switch (nsId)
                            {
                                case 182:
                                    typeName = typeof(LinkedEngageLockNde).ToString();
                                    break;
                                case 186:
                                    typeName = typeof(LinkedEngageLockLe).ToString();
                                    break;
                                case 210:
                                    typeName = typeof(LinkedEngageLockRmru).ToString();
                                    break;
                                case 212:
                                    typeName = typeof(LinkedEngageLockCte).ToString();
                                    break;
                            }
                        }

                        // The lock is checked under the type name chosen above. typeName stays
                        // null when the query found no matching node.
                        permission &= GroupSecurity.UserHasObjectPermission(
                            objId,
                             typeName,
                            permissionType);
                        break;

                    

                    // Action types not listed need no extra permission and leave the result
                    // unchanged.
                    default:
                        break;
                }
            }

            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in this objects' component tree
        /// </summary>
        /// <param name="databaseId">GlobalActionGroup's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all components</returns>
        public static bool UserHasComponentPermissionForGlobalTriggerActionGroup(int databaseId,
            AccessPermissionType permissionType, bool calledFromAction, int callingActionId)
        {
            // Each action in the group is checked as a TriggerAction object, and actions with id
            // -1 are skipped. When calledFromAction is true, the action whose id equals
            // callingActionId is left out. Example: for a group holding actions 4, 7 and 9, called
            // from action 7, only 4 and 9 are checked.
            bool permission = true;

            //List the actions to verify
            List<GlobalAction> actions = GlobalActionGroup.Read(
                    (short)databaseId).Actions;
            // Actions are checked only at the TriggerAction level. Their targets are not walked,
            // so this call does not recurse into UserHasComponentPermissionForGlobalTriggerAction.
            foreach (GlobalAction action in actions)
            {
                if (action.GlobalAction_ID != -1)
                {
                    //If called from the GlobalAction, we don't need to check
                    //itself recursively
                    if (!calledFromAction || callingActionId != action.GlobalAction_ID)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            action.GlobalAction_ID,
                            typeof(TelmeVan.AccessUI.Objects.Global.TriggerAction).ToString(),
                            permissionType);

                        if (!permission)
                        {
                            // The first denied action ends the loop with false.
                            break;
                        }
                    }
                }
            }

            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in this objects' component tree
        /// </summary>
        /// <param name="databaseId">GlobalTriggerProcedure's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all components</returns>
        public static bool UserHasComponentPermissionForGlobalTriggerProcedure(int databaseId, AccessPermissionType permissionType)
        {
            // Each action group of the procedure is checked as a TriggerActionGroup object,
            // skipping id -1. The groups' actions are not walked. The procedure record is used
            // without a null test.
            bool permission = true;

            //List all action groups within the procedure
            List<GlobalActionGroup> actionGroups = GlobalProcedure.Read(
                (short)databaseId).ActionGroups;

            foreach (GlobalActionGroup actionGroup in actionGroups)
            {
                if (actionGroup.GlobalActionGroup_ID != -1)
                {
                    permission &= GroupSecurity.UserHasObjectPermission(
                        actionGroup.GlobalActionGroup_ID,
                        typeof(TelmeVan.AccessUI.Objects.Global.TriggerActionGroup).ToString(),
                        permissionType);

                    if (!permission)
                    {
                        break;
                    }
                }
            }


            // True when every action group passed, or when the procedure has none.
            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in this objects' component tree
        /// </summary>
        /// <param name="databaseId">GlobalTrigger's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all components</returns>
        public static bool UserHasComponentPermissionForGlobalTrigger(int databaseId,
            AccessPermissionType permissionType, bool calledFromTrigger, int triggerId)
        {
            // Checks the trigger's procedure, action group and time zone links, then the user
            // level in Argument2 for access-granted reader triggers, and finally the source item
            // chosen by SourceType_ID. Each step runs only while permission holds. A missing
            // trigger record yields true.
            bool permission = true;

            GlobalTrigger globalTrigger = GlobalTrigger.Read((short)databaseId);

            if (globalTrigger != null)
            {
                if (permission)
                {
                    // The procedure link is checked as a TriggerProcedure when it is set and not
                    // -1.
                    if (globalTrigger.GlobalProcedure_ID.HasValue)
                    {
                        if (globalTrigger.GlobalProcedure_ID.Value != -1)
                        {
                            permission &= GroupSecurity.UserHasObjectPermission(
                                globalTrigger.GlobalProcedure_ID.Value,
                                typeof(TelmeVan.AccessUI.Objects.Global.TriggerProcedure).ToString(),
                                permissionType);
                        }
                    }
                }

                if (permission)
                {
                    // The action group link is checked as a TriggerActionGroup when it is set and
                    // not -1.
                    if (globalTrigger.GlobalActionGroup_ID.HasValue)
                    {
                        if (globalTrigger.GlobalActionGroup_ID.Value != -1)
                        {
                            permission &= GroupSecurity.UserHasObjectPermission(
                                globalTrigger.GlobalActionGroup_ID.Value,
                                typeof(TelmeVan.AccessUI.Objects.Global.TriggerActionGroup).ToString(),
                                permissionType);
                        }
                    }
                }

                if (permission)
                {
                    // The time zone link is checked under the TimeZone type name when it is set
                    // and not -1.
                    if (globalTrigger.TimeZone_ID.HasValue)
                    {
                        if (globalTrigger.TimeZone_ID.Value != -1)
                        {
                            permission &= GroupSecurity.UserHasObjectPermission(
                                globalTrigger.TimeZone_ID.Value,
                                typeof(TimeZone).ToString(),
                                permissionType);
                        }
                    }
                }

                //Check the access group in SourceType & TransactionType = 6
                if (permission)
                {
                    if ((globalTrigger.SourceType_ID.HasValue) &&
                        (globalTrigger.TransactionType_ID.HasValue))
                    {
                        // Only the pair of an AccessControlReader source and an AccessGranted
                        // transaction qualifies. Both Argument1 and Argument2 must have values,
                        // and Argument2 is then checked as a UserLevel object.
                        if ((globalTrigger.SourceType_ID.Value ==
                            (short)MercurySCPTransSrcType.AccessControlReader) &&
                            (globalTrigger.TransactionType_ID.Value ==
                            (short)MercurySCPTransType.AccessGranted))
                        {
                            if (globalTrigger.Argument1.HasValue 
                                && globalTrigger.Argument2.HasValue
                                && permission)
                            {
                                //Access group could be null
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    globalTrigger.Argument2.Value,
                                    typeof(UserLevel).ToString(),
                                    permissionType);
                            }
                        }
                    }
                }

                //Check the trigger source item type 
                if (permission)
                {
                    if ((globalTrigger.SourceType_ID.HasValue) &&
                            (globalTrigger.SourceItem_ID.HasValue))
                    {
                        // SourceItem_ID is the source object's id, and SourceType_ID, cast to
                        // MercurySCPTransSrcType, chooses its type. Source types not listed add no
                        // check.
                        int objId = globalTrigger.SourceItem_ID.Value;
                        switch ((MercurySCPTransSrcType)globalTrigger.SourceType_ID.Value)
                        {
                            //Reader, ACR, Elevator
                            case MercurySCPTransSrcType.Elevator:
                            case MercurySCPTransSrcType.ElevatorFloor:
                            case MercurySCPTransSrcType.AccessControlReader:
                            case MercurySCPTransSrcType.AcrPair:
                            case MercurySCPTransSrcType.Reader:
                            case MercurySCPTransSrcType.ElevatorReader:
                                //Get the ACR
                                AccessControlReader acr = AccessControlReader.Read((short)objId);
                                if (acr != null)
                                {
                                    bool isDoor = AccessControlReader.IsDoor(acr.ACR_ID);

                                    if (isDoor)
                                    {
                                        permission &= GroupSecurity.UserHasObjectPermission(
                                            objId,
                                            typeof(Door).ToString(),
                                            permissionType);

                                        if (permission)
                                        {
                                            permission &= UserHasComponentPermissionForDoor(
                                                objId,
                                                permissionType, false);
                                        }
                                    }
                                    else
                                    {
                                        permission &= GroupSecurity.UserHasObjectPermission(
                                            objId,
                                            typeof(Elevator).ToString(),
                                            permissionType);

                                        if (permission)
                                        {
                                            permission &= UserHasComponentPermissionForElevator(
                                                objId,
                                                permissionType);
                                        }
                                    }
                                }
                                break;

                            // Area, control point, monitor point, alarm point group and procedure
                            // sources are checked as their own object types only. Their components
                            // are not walked.
                            case MercurySCPTransSrcType.AccessArea:
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    objId,
                                    typeof(AccessArea).ToString(),
                                    permissionType);
                                break;

                            case MercurySCPTransSrcType.ControlPoint:
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    objId,
                                    typeof(ControlPoint).ToString(),
                                    permissionType);
                                break;

                            case MercurySCPTransSrcType.MonitorPoint:
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    objId,
                                    typeof(MonitorPoint).ToString(),
                                    permissionType);
                                break;

                            case MercurySCPTransSrcType.AlarmPointGroup:
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    objId,
                                    typeof(TelmeVan.AccessUI.Objects.Global.AlarmPointGroup).ToString(),
                                    permissionType);
                                break;

                            case MercurySCPTransSrcType.GlobalTriggerProcedure:
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    objId,
                                    typeof(TelmeVan.AccessUI.Objects.Global.TriggerProcedure).ToString(),
                                    permissionType);
                                break;

                            // Site sources are checked as SCP objects, the same as Scp sources, by
                            // the source item id.
                            case MercurySCPTransSrcType.Scp:
                            case MercurySCPTransSrcType.Site:
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    objId,
                                    typeof(SCP).ToString(),
                                    permissionType);
                                break;

                            //All the SIO types
                            case MercurySCPTransSrcType.SiteIOBoard:
                            // All four SIO source kinds check the same id as an SIO object. The
                            // SIO's points are not walked.
                            case MercurySCPTransSrcType.SiteIOControl:
                            case MercurySCPTransSrcType.SiteIOInput:
                            case MercurySCPTransSrcType.SiteIOOutput:
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    objId,
                                    typeof(SIO).ToString(),
                                    permissionType);
                                break;

                            case MercurySCPTransSrcType.TimeZone:
                                permission &= GroupSecurity.UserHasObjectPermission(
                                    objId,
                                    typeof(TimeZone).ToString(),
                                    permissionType);
                                break;

                            case MercurySCPTransSrcType.Trigger:

                                //This isn't fool proof given that the trigger might
                                //change by the user while they are managing the global procs, 
                                //but the new permissions might include this trigger id
                                //for which there was no call to navigate to....
                                //Example: user opens global procedures, changes our
                                //procedure's "any source" trigger from trigger A to trigger Q.
                                //Note: they don't actually save anything yet. They change
                                //their mind and just close the dialog. At this point there is no
                                //valid permission check to do because trigger "Q" appears
                                //as a valid, save selectable trigger id and this could
                                //include permission information that was not originally
                                //loaded in the user's system settings file upon login.
                                if ((!calledFromTrigger) || (triggerId != objId))
                                {
                                    // When the method is called from a trigger whose id equals
                                    // this source id, the self-reference is skipped. Otherwise the
                                    // source trigger is checked as a Trigger object, without
                                    // walking its own links.
                                    permission &= GroupSecurity.UserHasObjectPermission(
                                        objId,
                                        typeof(TelmeVan.AccessUI.Objects.Global.Trigger).ToString(),
                                        permissionType);
                                }
                                break;

                            default:
                                break;
                        }
                    }
                }
            }


            // True when every link checked above passed. A missing record, or a trigger with no
            // links, also yields true.
            return permission;
        }


        /// <summary>
        /// Verifies the user has permission in this objects' component tree
        /// </summary>
        /// <param name="databaseId">AlarmAckTrigger's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all components</returns>
        public static bool UserHasComponentPermissionForAlarmAckTrigger(int databaseId, AccessPermissionType permissionType)
        {
            // Checks the priority level and instruction links, then the source item chosen by
            // SourceType_ID. The record is dereferenced without a null test, so the id must name
            // an existing alarm acknowledgement trigger.
            bool permission = true;

            Premisys.AlarmAckTrigger alarmAckTrigger = Premisys.AlarmAckTrigger.Read((short)databaseId);

            if (permission)
            {
                // The priority level is checked as an AlarmAckPriority object when it is set and
                // not -1.
                if (alarmAckTrigger.PriorityLevel_ID.HasValue)
                {
                    if (alarmAckTrigger.PriorityLevel_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            alarmAckTrigger.PriorityLevel_ID.Value,
                            typeof(AlarmAckPriority).ToString(),
                            permissionType);
                    }
                }
            }

            if (permission)
            {
                // The instruction is checked as an AlarmAckInstruction object when it is set and
                // not -1.
                if (alarmAckTrigger.AlarmAckInstruction_ID.HasValue)
                {
                    if (alarmAckTrigger.AlarmAckInstruction_ID.Value != -1)
                    {
                        permission &= GroupSecurity.UserHasObjectPermission(
                            alarmAckTrigger.AlarmAckInstruction_ID.Value,
                            typeof(AlarmAckInstruction).ToString(),
                            permissionType);
                    }
                }
            }

            //Check the trigger source item type 
            if (permission)
            {
                if ((alarmAckTrigger.SourceType_ID.HasValue) &&
                        (alarmAckTrigger.SourceItemDBID.HasValue))
                {
                    int objId = alarmAckTrigger.SourceItemDBID.Value;
                    switch ((MercurySCPTransSrcType)alarmAckTrigger.SourceType_ID.Value)
                    {
                        // ACR, ACR pair and elevator sources are checked under the Premisys
                        // AccessControlReader type name, not under Door or Elevator. Their
                        // components are not walked, unlike in the global trigger check.
                        case MercurySCPTransSrcType.AccessControlReader:
                        case MercurySCPTransSrcType.AcrPair:
                        case MercurySCPTransSrcType.Elevator:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(Premisys.AccessControlReader).ToString(),
                                permissionType);
                            break;

                        case MercurySCPTransSrcType.AccessArea:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(AccessArea).ToString(),
                                permissionType);
                            break;

                        case MercurySCPTransSrcType.ControlPoint:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(ControlPoint).ToString(),
                                permissionType);
                            break;

                        case MercurySCPTransSrcType.MonitorPoint:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(MonitorPoint).ToString(),
                                permissionType);
                            break;

                        case MercurySCPTransSrcType.AlarmPointGroup:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(TelmeVan.AccessUI.Objects.Global.AlarmPointGroup).ToString(),
                                permissionType);
                            break;

                        case MercurySCPTransSrcType.GlobalTriggerProcedure:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(TelmeVan.AccessUI.Objects.Global.TriggerProcedure).ToString(),
                                permissionType);
                            break;

                        // Scp and Site sources are checked as SCP objects, and all SIO kinds as
                        // the SIO, as in the global trigger check.
                        case MercurySCPTransSrcType.Scp:
                        case MercurySCPTransSrcType.Site:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(SCP).ToString(),
                                permissionType);
                            break;

                        //All the SIO types
                        case MercurySCPTransSrcType.SiteIOBoard:
                        case MercurySCPTransSrcType.SiteIOControl:
                        case MercurySCPTransSrcType.SiteIOInput:
                        case MercurySCPTransSrcType.SiteIOOutput:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(SIO).ToString(),
                                permissionType);
                            break;

                        case MercurySCPTransSrcType.TimeZone:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(TimeZone).ToString(),
                                permissionType);
                            break;

                        // Trigger sources are checked as Trigger objects with no self-skip,
                        // because this method has no calling-trigger arguments.
                        case MercurySCPTransSrcType.Trigger:
                            permission &= GroupSecurity.UserHasObjectPermission(
                                objId,
                                typeof(TelmeVan.AccessUI.Objects.Global.Trigger).ToString(),
                                permissionType);
                            break;

                        default:
                            break;
                    }
                }
            }

            return permission;
        }

        /// <summary>
        /// Verifies the user has permission in this objects' component tree
        /// </summary>
        /// <param name="databaseId">object's database id</param>
        /// <param name="permissionType">AccessPermissionType such as View or Manage</param>
        /// <returns>True if the user has access for all components</returns>
        public static bool UserHasComponentPermissionForPhotoRecall(int databaseId,
            AccessPermissionType permissionType)
        {
            // The check uses PhotoRecallConfig_ID read from the record rather than databaseId. A
            // missing record yields true.
            bool permission = true;

            Premisys.PhotoRecallConfig photoRecall = Premisys.PhotoRecallConfig.Read((short)databaseId);

            if (photoRecall != null)
            {
                permission &= GroupSecurity.UserHasObjectPermission(
                    photoRecall.PhotoRecallConfig_ID,
                    typeof(PhotoRecallConfiguration).ToString(),
                    permissionType);
            }

            return permission;
        }

        #endregion

        #region CreateFilteredView
        /// <summary>
        /// Create a view of a table item with all rows removed where the
        /// current user is not allowed permission to view the object
        /// </summary>
        /// <param name="table">Table of information</param>
        /// <param name="columnName">column name that contains the database id</param>
        /// <param name="typeName">Type name of the object as defined in TelmeVan.AccessUI.Objects</param>
        /// <returns>DataView of the table, which has the available items</returns>
        public static DataView CreateFilteredView(DataTable table, string columnName, string typeName)
        {
            // Passes String.Empty as the extra filter, which the four-argument overload treats as
            // "no extra clause".
            return CreateFilteredView(table, columnName, typeName, String.Empty);
        }

        /// <summary>
        /// Create a view of a table item with all rows removed where the
        /// current user is not allowed permission to view the object
        /// </summary>
        /// <param name="table">Table of information</param>
        /// <param name="columnName">column name that contains the database id</param>
        /// <param name="typeName">Type name of the object as defined in TelmeVan.AccessUI.Objects</param>
        /// <param name="additionalFilter">A string containing any additional filter to apply to the view</param>
        /// <returns>DataView of the table, which has the available items</returns>
        [SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "TelmeVan.AccessUI.Objects.Cache", Justification = "Microsoft generated the need for this")]
        [Localizable(false)]
        public static DataView CreateFilteredView(DataTable table, string columnName, string typeName,
            string additionalFilter)
        {
            // Builds a RowFilter of the form "extra AND col <> id1 AND col <> id2" that leaves out
            // denied ids. Users in the SecurityAdministrator role get no permission filtering,
            // only the extra filter.
            DataView dataView = null;

            // Role membership is read from the current thread's principal, so the call must run on
            // a thread whose principal is the signed-in user.
            if (!Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
            {
                StringBuilder filter = new StringBuilder();

                // When an extra filter is given it comes first, followed by FILTER_AND, so the id
                // exclusions are ANDed onto it.
                if (additionalFilter != String.Empty)
                {
                    filter.AppendFormat("{0}{1}", additionalFilter, FILTER_AND);
                }

                // Every row costs one GroupSecurity call and possibly a component walk with
                // further reads, so the work grows with the table size.
                foreach (DataRow row in table.Rows)
                {
                    // Convert.ToInt32 throws for a DBNull id cell. Rows whose id is -1 get no
                    // check and no clause, so they stay in the view.
                    int id = Convert.ToInt32(row[columnName]);

                    if (id != -1)
                    {
                        bool permission = true;

                        // Every row is checked for View whatever the caller does next. The object
                        // must be viewable before any component check runs.
                        permission &= GroupSecurity.UserHasObjectPermission(
                            id,
                            typeName,
                            AccessPermissionType.View);

                        if (permission)
                        {
                            //Check SIO component permissions as well
                            if (typeName == typeof(SIO).ToString())
                            {
                                permission &= UserHasComponentPermissionForSio(
                                    id,
                                    AccessPermissionType.View);
                            }
                            else if (typeName == typeof(SCP).ToString())
                            {
                                permission &= UserHasComponentPermissionForController(
                                    id,
                                    AccessPermissionType.View);
                            }
                            else if (typeName == typeof(AccessGroupGlobal).ToString())
                            {
                                permission &= UserHasComponentPermissionForAccessGroup(
                                    id,
                                    AccessPermissionType.View);
                            }
                            else if (typeName == typeof(MonitorPoint).ToString())
                            {
                                permission &= UserHasComponentPermissionForMonitorPoint(
                                    id, AccessPermissionType.View);
                            }
                            else if (typeName == typeof(ControlPoint).ToString())
                            {
                                permission &= UserHasComponentPermissionForControlPoint(
                                    id, AccessPermissionType.View);
                            }
                            else if (typeName == typeof(AlarmPointGroup).ToString())
                            {
                                permission &= UserHasComponentPermissionForAlarmPointGroup(
                                    id, AccessPermissionType.View);
                            }
                            else if (typeName == typeof(ACR).ToString())
                            {
                                // For ACR rows, the record decides between door and elevator. That
                                // repeats a Door or Elevator object check on the same id before
                                // the components are walked.
                                permission &= UserHasComponentPermissionForDoorOrElevator(
                                    id,
                                    AccessPermissionType.View);
                            }
                            else if (typeName == typeof(Door).ToString())
                            {
                                permission &= UserHasComponentPermissionForDoor(
                                    id,
                                    AccessPermissionType.View, false);
                            }
                            else if (typeName == typeof(Elevator).ToString())
                            {
                                permission &= UserHasComponentPermissionForElevator(
                                    id,
                                    AccessPermissionType.View);
                            }
                            else if (typeName == typeof(TimeZone).ToString())
                            {
                                permission &= UserHasComponentPermissionForTimeZone(
                                    id,
                                    AccessPermissionType.View);
                            }
                            else if (typeName == typeof(TriggerAction).ToString())
                            {
                                permission &= UserHasComponentPermissionForGlobalTriggerAction(
                                    id,
                                    AccessPermissionType.View);
                            }
                            else if (typeName == typeof(Trigger).ToString())
                            {
                                permission &= UserHasComponentPermissionForGlobalTrigger(
                                    id,
                                    AccessPermissionType.View, false, -1);
                            }
                            else if (typeName == typeof(AlarmAckTrigger).ToString())
                            {
                                permission &= UserHasComponentPermissionForAlarmAckTrigger(
                                    id,
                                    AccessPermissionType.View);
                            }
                            else if (typeName == typeof(TriggerActionGroup).ToString())
                            {
                                permission &= UserHasComponentPermissionForGlobalTriggerActionGroup(
                                    id, AccessPermissionType.View, false, -1);
                            }
                        }

                        // Each denied id becomes a "column <> id" clause followed by FILTER_AND.
                        // Example: columnName Door_ID with denied ids 3 and 8 and no extra filter
                        // gives "Door_ID <> 3 AND Door_ID <> 8 AND ".
                        if (!permission)
                        {
                            filter.AppendFormat("{0} <> {1}{2}", columnName,
                                id.ToString(), FILTER_AND);
                        }
                    }
                }

                string filterString = filter.ToString();

                // The filter is non-empty whenever an extra filter was given, even if no id was
                // denied.
                if (filterString.Length > 0)
                {
                    // Drops the trailing FILTER_AND. With the example above, this leaves "Door_ID
                    // <> 3 AND Door_ID <> 8".
                    filterString = filterString.Substring(0, filterString.Length -
                        FILTER_AND.Length);
                    // A new DataView is created, so the table's DefaultView is not filtered. Rows
                    // added or changed later are filtered by the same fixed list of ids and are
                    // not checked again.
                    dataView = new DataView(table, filterString, String.Empty,
                        DataViewRowState.CurrentRows);
                }
                else
                {
                    // With nothing denied and no extra filter, the table's shared DefaultView is
                    // returned as it is. Any sort or filter already set on that view carries over
                    // to the caller.
                    dataView = table.DefaultView;
                }
            // Security Administrator group user
            }
            else if (additionalFilter != String.Empty)
            {
                // Administrators get only the extra filter, applied in a new view over the current
                // rows.
                dataView = new DataView(table, additionalFilter, String.Empty, DataViewRowState.CurrentRows);
            }
            else
            {
                // Administrators with no extra filter get the shared DefaultView unchanged.
                dataView = table.DefaultView;
            }
            return dataView;
        }
        #endregion
    }
}
