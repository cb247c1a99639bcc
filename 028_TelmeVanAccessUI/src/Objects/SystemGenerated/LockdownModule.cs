using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common.ChangeNotification;
using TelmeVan.Premisys;
using TelmeVan.Types;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Objects.SystemGenerated
{
	public static class LockdownModule
	{
		public static void CreateProceduresForBuilding(short buildingId)
		{
			var scpIds = GetScpidsForBuilding(buildingId);
			foreach (var scpId in scpIds)
			{
				//delete any procedure that may be here unexpectedly
				SystemGeneratedManager.DeleteProceduresForBuilding(scpId);
				SystemGeneratedManager.Instance.CreateLockdownProcedures(scpId, buildingId);
			}
		}

		public static void CreateProceduresForScp(short scpId)
		{
			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				var components =
					dataContext.BuildingMembers.Where(b => b.Namespace_Id == 70).Join(
						dataContext.AccessControlReaders.Where(a => a.SCP_ID == scpId), b => b.Node_Id, a => a.ACR_ID,
						(b, a) => b.Building_Id).Distinct().ToList();

				//remove anything that's there as a safety measure, then add the buildings
				SystemGeneratedManager.DeleteProceduresForBuilding(scpId);
				// An SCP with no reader in any building gets only the delete, so it ends with no
				// lockdown procedures.
				if (components.Count == 1)
				{
					var singleBuilding = components.First();
					SystemGeneratedManager.Instance.CreateLockdownProcedures(scpId, singleBuilding);
				}
				else if (components.Count > 1)
				{
					//an SCP in multiple buildings is not supported
					throw new Exception("Invalid building data");
				}
				//if 0, then no logic needed, since no procedures already there and nothing to create.
			}
		}

		public static void DeleteProceduresForBuilding(short buildingId)
		{
			var scpIds = GetScpidsForBuilding(buildingId);
			foreach (var scpId in scpIds)
			{
				SystemGeneratedManager.DeleteProceduresForBuilding(scpId);
			}
		}

		public static void DeleteProceduresForScp(short scpId)
		{
			SystemGeneratedManager.DeleteProceduresForBuilding(scpId);
		}

		public static void ExecuteBuildingModeChange(List<short> buildingIds, BuildingMode mode)
		{
			//first begin a database transaction to write out to the database the building modes
			var results = SetBuildingModesInDatabase(buildingIds, mode);

			//if we are changing to lockdown, and we were in auto lockdown, then we must cancel that
			if (mode == BuildingMode.Lockdown)
			{
				// Buildings whose previous mode was 3 are also sent the Normal procedures before
				// the Lockdown procedures below, so the Normal run must come first. Only previous
				// modes read before the update are checked, so the new Lockdown value does not
				// match here.
				results.Where(m => m.Item2 == 3).ToList().ForEach(m => ExecuteBuildingModeChange(m.Item1, BuildingMode.Normal));
			}

			//now execute the procedures for each of the buildings
			foreach (var buildingId in buildingIds)
			{
				ExecuteBuildingModeChange(buildingId, mode);
			}

			//this is to cause all clients to re-pull the system data
			using (var client = ChangeNotificationServiceClientFactory.One.CheckoutService())
			{
				// Sent once after all buildings are done, not once per building.
				client.Value.SendUpdate(ChangeNotificationType.HomeNotification, string.Empty);
			}

		}

		private static void ExecuteBuildingModeChange(short buildingId, BuildingMode mode)
		{
			var scpIds = GetScpidsForBuilding(buildingId);
			foreach (var scpId in scpIds)
			{
				SystemGeneratedManager.Instance.ExecuteProcedureForBuidlingMode(scpId, mode);
			}
		}

		public static IEnumerable<short> GetScpidsForBuilding(short buildingId)
		{
			IEnumerable<short> scpIds;
			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				scpIds = dataContext.AccessControlReaders.Where(a => dataContext.BuildingMembers
					.Where(m => m.Namespace_Id == 70 && m.Building_Id == buildingId).Select(m => m.Node_Id).Contains(a.ACR_ID))
					.Select(a => (short)a.SCP_ID).Distinct().ToList();
			}

			return scpIds;
		}

		private static IEnumerable<Tuple<short, int>> SetBuildingModesInDatabase(IEnumerable<short> buildingIds, BuildingMode mode)
		{
			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				var buildings = dataContext.Buildings.Where(b => buildingIds.Contains(b.Building_Id));

				// The previous modes are read before the update so the caller can see what each
				// building was in. Ids with no matching building are left out, and duplicate ids
				// give one entry.
				List<Tuple<short, int>> previousModes = buildings.Select(b => Tuple.Create(b.Building_Id, b.CurrentMode)).ToList();

				foreach (var building in buildings)
				{
					building.CurrentMode = (int) mode;
				}

				// All modes are written in one SubmitChanges, so the whole list succeeds or fails
				// together, before any procedure runs.
				dataContext.SubmitChanges();

				return previousModes;
			}
		}
	}
}
