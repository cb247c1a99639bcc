/*
 * Checks a global access group before it is saved, and records the first failure's message in
 * ValidationResult. Validate runs the checks in a fixed order, and each one runs only if the one
 * before it passed. Referenced time zones must exist, each elevator's floor time zones must match
 * its floor count, and referenced readers must exist. After that, the affected controllers' card
 * databases and access level totals are checked. Per-card problems are shown in a dialog instead
 * of being returned as text, and query failures go through the application exception handler, so a
 * failed result can carry an empty message.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Utilities
{
    using SCP = TelmeVan.Premisys.SCP;
    using CardDatabase = TelmeVan.Premisys.CardDatabase;
    /// <summary>
    /// ValidationResult is assigned only on failure and is never reset, so a reused instance can
    /// keep an old message after a later Validate call succeeds.
    /// </summary>
    class GlobalAccessGroupValidator
    {
        /// <summary>
        /// Contains a set of messages that describe the validation error(s) that occurred.
        /// </summary>
        public string ValidationResult = string.Empty;

        /// <summary>
        /// Validates the provided global access group checking for any situation where the feature is configured
        /// to a state where it cannot execute.
        /// </summary>
        /// <param name="allAcrs">List of ACRs in system.</param>
        /// <param name="allTimeZones">List of time zones in system.</param>
        /// <param name="globalAccessGroup">Global access group to validate.</param>
        /// <param name="hasNdeLocks">An NDE lock is selected in this AG</param>
        /// <returns>Flag indicating if it is valid or not.</returns>
        public bool Validate(List<AccessControlReader> allAcrs, List<Premisys.TimeZone> allTimeZones, AccessGroupGlobal globalAccessGroup, bool hasNdeLocks = false)
        {
            // Assume all validations pass
            bool isValid = true;

            // Get all controllers affected
            List<SCP> affectedControllers = globalAccessGroup.GetAffectedControllers(allAcrs);

            // Only the first failing check's message is recorded, because each later check is
            // nested inside the success branch of the one before it. affectedControllers is
            // computed above whatever the outcome.
            if (ValidateTimeZones(globalAccessGroup, allTimeZones))
            {
                if (ValidateTimeZonesMatchNumOfRelays(globalAccessGroup))
                {
                    if (ValidateAcrs(globalAccessGroup, allAcrs))
                    {
                        // With no affected controllers, the group is valid only when an NDE lock
                        // is selected. Otherwise it fails with the no-access-levels message.
                        if (affectedControllers.Count > 0)
                        {
                            // Check cards
                            KeyValuePair<bool, string> result = ValidateCards(affectedControllers, globalAccessGroup);
                            isValid = result.Key;
                            if (isValid)
                            {
                                // Controllers are checked one at a time, and the loop stops at the
                                // first one whose access level total would exceed the limit,
                                // keeping that controller's message.
                                foreach (SCP controller in affectedControllers)
                                {
                                    if (isValid)
                                    {
                                        // Check controller
                                        result = ValidateController(controller, globalAccessGroup);
                                        isValid = result.Key;
                                        if (!result.Key)
                                        {
                                            ValidationResult = result.Value;
                                            break;
                                        }
                                    }
                                    if (!isValid)
                                    {
                                        break;
                                    }
                                }
                            }
                            else
                            {
                                // ValidateCards can fail with an empty message when the problem
                                // was shown in the card dialog or reported by the exception
                                // handler, so ValidationResult may be empty here.
                                ValidationResult = result.Value;
                            }
                        }
                        else if (!hasNdeLocks)
                        {
                            isValid = false;
                            ValidationResult = ResConstants.ValidateAccessGroupNoAccessLevels;
                        }
                    }
                    else
                    {
                        ValidationResult = Access.Common.ResUI.At_least_one_Door__Elevator__or_Rack_you_have_included_no_longer_exists_in_the_system_;
                        isValid = false;
                    }
                }
                else
                {
                    ValidationResult = Access.Common.ResUI.A_change_in_your_Elevator_or_Rack_configuration_requires_a_reassignment_of_timezones___ASSIGNED_BY_FLOOR__or__ASSIGNED_BY_LATCH__must_be_used_on_the_Elevator_Rack_that_was_modified_;
                    isValid = false;
                }
            }
            else
            {
                ValidationResult = Access.Common.ResUI.At_least_one_Time_Zone_you_have_assigned_no_longer_exists_in_the_system_;
                isValid = false;
            }

            return isValid;
        }

        /// <summary>
        /// Gathers the distinct time zone IDs used by door, Ralvaria reader and elevator floor
        /// assignments, and returns true when each non-negative one matches some TimeZone_ID in the
        /// system. For example, door values {2, -1} and floor values {5} pass against system zones
        /// {2, 5}, because -1 is not checked, but they fail if zone 5 is missing. With no
        /// non-negative IDs the result is true, even for an empty system list.
        /// </summary>
        private static bool ValidateTimeZones(AccessGroupGlobal globalAccessGroup, List<Premisys.TimeZone> AllTimeZones)
        {
            // Get all unique time zones
            var controllerTimeZones = globalAccessGroup.DoorTimeZones.Values.Distinct();
            var ralvariaTimeZones = globalAccessGroup.RalvariaReaderTimeZones.Values.Distinct();

            // Elevator assignments are nested per reader and per floor, so their values are
            // flattened into one list, skipping duplicates.
            List<short> elevatorTimeZones = new List<short>();
            foreach (var ele in globalAccessGroup.ElevatorTimeZones)
            {
                foreach(var floorTimeZone in ele.Value)
                {
                    if (!elevatorTimeZones.Contains(floorTimeZone.Value))
                    {
                        elevatorTimeZones.Add(floorTimeZone.Value);
                    }
                }
            }

            // Get all unique time zones
            var allTimZones = ralvariaTimeZones.ToList().Union(controllerTimeZones.Union(elevatorTimeZones)).Distinct();

            // Get rid of negative time zones
            var validTimeZones = allTimZones.Where(tz => tz >= 0);

            // Get all time zones that don't exist in the system
            var invalidTimeZones = validTimeZones.Where(tz => AllTimeZones.All(t => t.TimeZone_ID != tz)).ToList();
            return (invalidTimeZones.Count == 0);
        }

        /// <summary>
        /// Returns false as soon as any elevator reader's FloorCount differs from the number of
        /// floor time zones stored for it, for example 8 floors with 6 entries. With no elevators
        /// it returns true.
        /// </summary>
        private static bool ValidateTimeZonesMatchNumOfRelays(AccessGroupGlobal globalAccessGroup)
        {
            foreach (var ele in globalAccessGroup.ElevatorTimeZones)
            {
                int floorCnt = AccessControlReader.FloorCount(ele.Key);
                if (floorCnt != ele.Value.Count)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Returns true when every reader the group references exists in AllAcrs. Door and Ralvaria
        /// readers are checked only when their assigned time zone is non-negative, while every
        /// elevator reader key is checked whatever its floor values.
        /// </summary>
        private static bool ValidateAcrs(AccessGroupGlobal globalAccessGroup, List<AccessControlReader> AllAcrs)
        {
            // Get all unique Acrs
            var controllerAcrs = globalAccessGroup.DoorTimeZones.Keys
                .Where(dacr => globalAccessGroup.DoorTimeZones[dacr] >= 0)
                .Distinct();
            var ralvariaAcrs = globalAccessGroup.RalvariaReaderTimeZones.Keys
                .Where(dacr => globalAccessGroup.RalvariaReaderTimeZones[dacr] >= 0)
                .Distinct();
            var elevatorAcrs = globalAccessGroup.ElevatorTimeZones.Select(eAcrFloor => eAcrFloor.Key).Distinct();

            // Get all ACRs that don't exist in the system
            var invalidAcrs = controllerAcrs
                .Where(d => AllAcrs.All(acr => acr.ACR_ID != d))
                .ToList();
            var invalidTelAcrs = ralvariaAcrs
                .Where(d => AllAcrs.All(acr => acr.ACR_ID != d))
                .ToList();
            var invalidEleAcrs = elevatorAcrs
                .Where(e => AllAcrs.All(acr => acr.ACR_ID != e))
                .ToList();
            return invalidAcrs.Count == 0 && invalidTelAcrs.Count == 0 && invalidEleAcrs.Count == 0;
        }

        /// <summary>
        /// Builds one list row per result with the name, the card database, the access levels per
        /// card, and AccessLevelsRequired plus one (a required value of 7 is shown as 8). The modal
        /// error dialog opens only when there is at least one row.
        /// </summary>
        private static void ShowCardValidationFailureDialog(List<ID_ValidateAccessLevelCountPerCardByScpResult> data)
        {
            List<ListViewItem> accessLevelsPerCardItems = new List<ListViewItem>();
            foreach (ID_ValidateAccessLevelCountPerCardByScpResult error in data)
            {
                ListViewItem item = new ListViewItem(error.Name);
                item.SubItems.Add(error.CardDatabase);
                item.SubItems.Add(error.AccessLevelsPerCard.ToString());
                item.SubItems.Add((error.AccessLevelsRequired + 1).ToString());
                accessLevelsPerCardItems.Add(item);
            }

            if (accessLevelsPerCardItems.Count > 0)
            {
                using (AccessLevelsPerCardErrorDialog dialog = new AccessLevelsPerCardErrorDialog(accessLevelsPerCardItems))
                {
                    // Show Error dialog
                    dialog.ShowDialog();

                }
            }
        }

        /// <summary>
        /// Validates the card database configurations
        /// </summary>
        private static KeyValuePair<bool, string> ValidateCards(List<SCP> controllers, AccessGroupGlobal globalAccessGroup)
        {
            bool isValid = true;
            string repString = String.Empty;

            List<ID_ValidateAccessLevelCountPerCardByScpResult> accessLevelsPerCardErrors = new List<ID_ValidateAccessLevelCountPerCardByScpResult>();
            // Controllers with SCPType_ID 128 are skipped entirely, so neither their card database
            // nor their per-card counts are checked.
            foreach (SCP scp in controllers.Where(s => s.SCPType_ID != 128))
            {
                CardDatabase cardDatabase = CardDatabase.Read(scp.CardDataBase_ID);
                if (cardDatabase == null)
                {
                    // When several controllers lack a card database, each one overwrites
                    // repString, so only the last controller's name is reported. The loop keeps
                    // going so the remaining controllers are still checked.
                    repString = String.Format(ResConstants.ValidateAccessGroupCardDatabase, scp.Node.Name);
                    isValid = false;
                }
                else
                {
                    // Validate that the assigned global AG doesn't exceed the maximum number
                    // of access levels per card per controller
                    List<ID_ValidateAccessLevelCountPerCardByScpResult> cardErrors = ValidateAccessLevelsPerCard(scp.SCP_ID, 
                        globalAccessGroup);
                    if (cardErrors == null)
                    {
                        // The query failed and the handler has already reported the error.
                        isValid = false;
                    }
                    else
                    {
                        // Errors from all controllers are collected first so they appear together
                        // in a single dialog after the loop.
                        accessLevelsPerCardErrors.AddRange(cardErrors);
                    }
                }
            }

            if (accessLevelsPerCardErrors.Count > 0)
            {
                ShowCardValidationFailureDialog(accessLevelsPerCardErrors);
                isValid = false;
            }

            return new KeyValuePair<bool, string>(isValid, repString);
        }

        /// <summary>
        /// Counts the access levels already on the controller. If the stored access group exists
        /// but has no access level on this controller yet, it adds one for the level the global
        /// group would create there, and only then compares the total with 32000. For example,
        /// 32000 existing levels give a new count of 32001, which fails. A group that cannot be
        /// read, or one already present on the controller, always passes.
        /// </summary>
        private static KeyValuePair<bool, string> ValidateController(SCP scp, AccessGroupGlobal globalAccessGroup)
        {
            const int accessGroupGlobalMaximum = 32000;
            bool isValid = true;
            string repString = String.Empty;

            //Check number of global access levels
            List<AccessLevel> accessLevels = scp.AccessLevels();
            int newAccessLevelCount = accessLevels.Count;

            // Get existing access group
            AccessGroup accessGroup = AccessGroup.Read(globalAccessGroup.AccessGroupID);
            if (accessGroup != null &&
                accessGroup.AccessLevels().All(al => al.SCP_ID != scp.SCP_ID))
            {
                newAccessLevelCount++;

                if (newAccessLevelCount > accessGroupGlobalMaximum)
                {
                    repString = String.Format(Access.Common.ResUI.Configuration_Invalid_for_Controller__0____Configuration_would_require__1__Access_Groups__Maximum_is__2_,
                                              scp.Node.Name, newAccessLevelCount, accessGroupGlobalMaximum);
                    isValid = false;
                }
            }

            return new KeyValuePair<bool, string>(isValid, repString);
        }

		/// <summary>
		/// Returns the access level per card errors for the given controller and global access group.
		/// The list is NULL when the query failed and the error was handled.
		/// </summary>		
		/// <param name="scpId"></param>
        /// <param name="globalAccessGroup"></param>
        private static List<ID_ValidateAccessLevelCountPerCardByScpResult> ValidateAccessLevelsPerCard(short scpId, AccessGroupGlobal globalAccessGroup)
		{
			// Stays null if either catch handles the exception without rethrowing, which is how
			// the caller tells a failed query from an empty result.
			List<ID_ValidateAccessLevelCountPerCardByScpResult> errorData = null;

			try
			{
				using (PremisysDataContext pDC = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					// ToList runs the query while the data context is still open. The caller
					// treats each returned row as a per-card error.
					errorData = pDC.ID_ValidateAccessLevelCountPerCardByScp(scpId, globalAccessGroup.AccessGroupID).ToList();
				}
			}
			catch (UpdateDataException udEx)
			{
				// The handler decides whether the exception propagates. If it returns true the
				// original exception is rethrown; otherwise the method falls through and returns
				// null.
				if (AppContext.One.ExHandler.Handle(udEx))
				{
					throw;
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				// Any other exception is written to trace and wrapped in an UpdateDataException so
				// the handler receives a single exception type. If the handler asks for a rethrow,
				// the wrapped exception is thrown, not the original.
				UpdateDataException newEx = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate,
						   new object[] { "GlobalAccessGroupValidator" });

				if (AppContext.One.ExHandler.Handle(newEx))
				{
					throw newEx;
				}
			}

			return errorData;
		}
    }
}
