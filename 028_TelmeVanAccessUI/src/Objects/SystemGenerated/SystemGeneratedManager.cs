using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;
using TelmeVan.Types;
using AccessSystemInterface = TelmeVan.Access.AccessSystemInterface;

namespace TelmeVan.AccessUI.Objects.SystemGenerated
{
	/// <summary>
	/// The objects the system generates for the user and hides from the trees (Node.IsSystemGenerated):
	/// a door's scheduled unlock, and per controller the lockdown procedures of its building.
	/// Each is a global procedure on the controller holding one action group of door mode actions,
	/// and the triggers that run it. The node of each object names its owner as its parent: the door
	/// for a door's objects, the controller for the lockdown procedures.
	/// </summary>
	public class SystemGeneratedManager
	{
		public static SystemGeneratedManager Instance { get; } = new SystemGeneratedManager();

		/// <summary>Door namespace id, as LockdownModule filters building members.</summary>
		private const short DoorNamespaceId = 70;

		/// <summary>The procedure that unlocks the door while its time zone is active.</summary>
		private const string DoorUnlockDescription = "Scheduled unlock";
		/// <summary>The procedure that puts the door back in its default mode when the time zone ends.</summary>
		private const string DoorRestoreDescription = "Scheduled unlock end";
		/// <summary>Marks a controller's lockdown procedure; the building mode's number follows.</summary>
		private const string BuildingModeDescription = "Building mode ";

		/// <summary>The access granted codes of a card read (AccessHelper's GeneralAccess codes 2, 7 and 8).</summary>
		private const long AccessGrantedCodeMap = (1L << 2) | (1L << 7) | (1L << 8);

		/// <summary>
		/// Keeps a door's scheduled unlock in step with the door: its old objects are removed, and a
		/// door with a time zone gets an unlock and an end procedure on its controller, run by the
		/// time zone becoming inactive (end) and either the time zone becoming active or, for a
		/// first-card unlock door, a card granted at the door while the time zone is active (unlock).
		/// </summary>
		public void UpdateSysObjects(Door door)
		{
			DeleteSysObjects(door);

			if (!door.AssociatedTimeZoneID.HasValue || door.AssociatedTimeZoneID.Value < 0)
			{
				return;
			}

			short timeZoneId = door.AssociatedTimeZoneID.Value;
			short scpId = (short)door.ScpId;
			short acrId = (short)door.AcrId;

			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				var reader = dataContext.AccessControlReaders.First(acr => acr.ACR_ID == acrId && acr.SCP_ID == scpId);
				var owner = new Owner(typeof(Door), door.Node_ID, DoorNamespaceId);

				short unlockId = CreateProcedure(dataContext, owner, scpId, door.Name + " " + DoorUnlockDescription, DoorUnlockDescription,
					new[] { Tuple.Create(acrId, (short)AcrMode.Unlock) });
				short restoreId = CreateProcedure(dataContext, owner, scpId, door.Name + " " + DoorRestoreDescription, DoorRestoreDescription,
					new[] { Tuple.Create(acrId, reader.Default_Mode_ID ?? (short)AcrMode.Card) });

				short timeZoneNamespaceId = NamespaceOf(dataContext, typeof(TimeZone));
				if (door.IsFirstCardUnlock)
				{
					CreateTrigger(dataContext, owner, scpId, door.Name + " " + DoorUnlockDescription, unlockId,
						MercurySCPTransSrcType.tranSrcACR, DoorNamespaceId, acrId,
						(short)TransactionStep_TransactionTypes.Access_Granted, AccessGrantedCodeMap, timeZoneId);
				}
				else
				{
					CreateTrigger(dataContext, owner, scpId, door.Name + " " + DoorUnlockDescription, unlockId,
						MercurySCPTransSrcType.tranSrcTimeZone, timeZoneNamespaceId, timeZoneId,
						(short)MercurySCPTransType.tranTypeCoS, 1L << (int)ChangeStatuses.Active, null);
				}

				CreateTrigger(dataContext, owner, scpId, door.Name + " " + DoorRestoreDescription, restoreId,
					MercurySCPTransSrcType.tranSrcTimeZone, timeZoneNamespaceId, timeZoneId,
					(short)MercurySCPTransType.tranTypeCoS, 1L << (int)ChangeStatuses.Inactive, null);

				dataContext.SubmitChanges();
			}
		}

		/// <summary>Removes the procedures and triggers generated for the door.</summary>
		public static void DeleteSysObjects(Door door)
		{
			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				DeleteOwnedObjects(dataContext, typeof(Door), door.Node_ID, null);
				dataContext.SubmitChanges();
			}
		}

		/// <summary>Removes the lockdown procedures of the controller, whatever building they were made for.</summary>
		public static void DeleteProceduresForBuilding(short scpId)
		{
			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				DeleteOwnedObjects(dataContext, typeof(SCP), scpId, BuildingModeDescription);
				dataContext.SubmitChanges();
			}
		}

		/// <summary>
		/// Creates on the controller one procedure per building mode that sets each of the building's
		/// doors on this controller to that mode: locked for a lockdown, disabled for a lockout, and
		/// back to the door's default mode otherwise.
		/// </summary>
		public void CreateLockdownProcedures(short scpId, short buildingId)
		{
			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				var doors = dataContext.AccessControlReaders
					.Where(a => a.SCP_ID == scpId && dataContext.BuildingMembers
						.Where(m => m.Namespace_Id == DoorNamespaceId && m.Building_Id == buildingId)
						.Select(m => m.Node_Id).Contains(a.ACR_ID))
					.ToList();
				var owner = new Owner(typeof(SCP), scpId, NamespaceOf(dataContext, typeof(SCP)));

				foreach (BuildingMode mode in Enum.GetValues(typeof(BuildingMode)).Cast<BuildingMode>().Distinct())
				{
					if (mode == BuildingMode.Unknown)
					{
						continue;
					}

					var doorModes = doors.Select(d => Tuple.Create(d.ACR_ID, DoorModeFor(mode, d.Default_Mode_ID))).ToList();
					CreateProcedure(dataContext, owner, scpId, string.Format("Building {0} {1}", buildingId, mode),
						BuildingModeDescription + (int)mode, doorModes);
				}

				dataContext.SubmitChanges();
			}
		}

		/// <summary>Runs on the controller its lockdown procedure for the mode; a controller without one is left alone.</summary>
		public void ExecuteProcedureForBuidlingMode(short scpId, BuildingMode mode)
		{
			short? procedureIndex;
			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				string description = BuildingModeDescription + (int)mode;
				procedureIndex = OwnedNodes(dataContext, typeof(SCP), scpId, typeof(TriggerProcedure))
					.Where(n => n.Description == description)
					.Join(dataContext.GlobalProcedures, n => n.Node_ID, p => p.GlobalProcedure_ID, (n, p) => p.SCP_Procedure_Index)
					.FirstOrDefault();
			}

			if (procedureIndex.HasValue)
			{
				new AccessSystemInterface().ProcedureControlCommand(scpId, procedureIndex.Value, (short)ProcedureCommands.ExecutePrefix_0, null);
			}
		}

		private static short DoorModeFor(BuildingMode mode, short? defaultMode)
		{
			switch (mode)
			{
				case BuildingMode.Lockdown:
					return (short)AcrMode.Locked;
				case BuildingMode.Lockout:
					return (short)AcrMode.Disable;
				default:
					return defaultMode ?? (short)AcrMode.Card;
			}
		}

		/// <summary>The node that owns generated objects: its type, node id and namespace.</summary>
		private class Owner
		{
			public Owner(Type type, int nodeId, short namespaceId)
			{
				UiId = type.FullName;
				NodeId = (short)nodeId;
				NamespaceId = namespaceId;
			}

			public string UiId { get; }
			public short NodeId { get; }
			public short NamespaceId { get; }
		}

		private static short NamespaceOf(PremisysDataContext dataContext, Type type)
		{
			return dataContext.NameSpaces.Where(n => n.UI_ID == type.FullName).Select(n => n.NameSpace_ID).First();
		}

		private static IQueryable<Node> OwnedNodes(PremisysDataContext dataContext, Type ownerType, short ownerNodeId, Type objectType)
		{
			string ownerUiId = ownerType.FullName;
			string objectUiId = objectType.FullName;
			return dataContext.Nodes.Where(n => n.IsSystemGenerated && n.UI_ID == objectUiId
				&& n.Parent_UI_ID == ownerUiId && n.Parent_Node_ID == ownerNodeId);
		}

		/// <summary>
		/// Deletes the generated procedures of the owner (those whose description starts with the
		/// prefix, when one is given), their action groups and actions, the triggers that run them,
		/// and the nodes of all these.
		/// </summary>
		private static void DeleteOwnedObjects(PremisysDataContext dataContext, Type ownerType, short ownerNodeId, string descriptionPrefix)
		{
			var procedureNodes = OwnedNodes(dataContext, ownerType, ownerNodeId, typeof(TriggerProcedure))
				.Where(n => descriptionPrefix == null || n.Description.StartsWith(descriptionPrefix)).ToList();
			var procedureIds = procedureNodes.Select(n => n.Node_ID).ToList();

			var groupIds = dataContext.GlobalProcedureActionGroups.Where(pg => procedureIds.Contains(pg.GlobalProcedure_ID))
				.Select(pg => pg.GlobalActionGroup_ID).ToList();
			var actionIds = dataContext.GlobalActionGroupActions.Where(ga => groupIds.Contains(ga.GlobalActionGroup_ID))
				.Select(ga => ga.GlobalAction_ID).ToList();
			var triggerIds = dataContext.GlobalTriggers.Where(t => t.GlobalProcedure_ID.HasValue && procedureIds.Contains(t.GlobalProcedure_ID.Value))
				.Select(t => t.GlobalTrigger_ID).ToList();

			dataContext.GlobalTriggerControllers.DeleteAllOnSubmit(dataContext.GlobalTriggerControllers.Where(tc => triggerIds.Contains(tc.GlobalTrigger_ID)));
			dataContext.GlobalTriggers.DeleteAllOnSubmit(dataContext.GlobalTriggers.Where(t => triggerIds.Contains(t.GlobalTrigger_ID)));
			dataContext.GlobalActionGroupActions.DeleteAllOnSubmit(dataContext.GlobalActionGroupActions.Where(ga => groupIds.Contains(ga.GlobalActionGroup_ID)));
			dataContext.GlobalActionControllers.DeleteAllOnSubmit(dataContext.GlobalActionControllers.Where(ac => actionIds.Contains(ac.GlobalAction_ID)));
			dataContext.GlobalActions.DeleteAllOnSubmit(dataContext.GlobalActions.Where(a => actionIds.Contains(a.GlobalAction_ID)));
			dataContext.GlobalProcedureActionGroups.DeleteAllOnSubmit(dataContext.GlobalProcedureActionGroups.Where(pg => procedureIds.Contains(pg.GlobalProcedure_ID)));
			dataContext.GlobalActionGroups.DeleteAllOnSubmit(dataContext.GlobalActionGroups.Where(g => groupIds.Contains(g.GlobalActionGroup_ID)));
			dataContext.GlobalProcedures.DeleteAllOnSubmit(dataContext.GlobalProcedures.Where(p => procedureIds.Contains(p.GlobalProcedure_ID)));

			string triggerUiId = typeof(Trigger).FullName;
			string groupUiId = typeof(TriggerActionGroup).FullName;
			string actionUiId = typeof(TriggerAction).FullName;
			dataContext.Nodes.DeleteAllOnSubmit(procedureNodes);
			dataContext.Nodes.DeleteAllOnSubmit(dataContext.Nodes.Where(n => n.IsSystemGenerated &&
				((n.UI_ID == triggerUiId && triggerIds.Contains(n.Node_ID)) ||
				 (n.UI_ID == groupUiId && groupIds.Contains(n.Node_ID)) ||
				 (n.UI_ID == actionUiId && actionIds.Contains(n.Node_ID)))));
		}

		/// <summary>Adds a hidden node for a generated object under its owner and returns the node id.</summary>
		private static short CreateNode(PremisysDataContext dataContext, Owner owner, Type objectType, string name, string description)
		{
			short namespaceId = NamespaceOf(dataContext, objectType);
			short nodeId = NextId(dataContext.Nodes.Where(n => n.NameSpace_ID == namespaceId).Select(n => n.Node_ID),
				Pending<Node>(dataContext).Where(n => n.NameSpace_ID == namespaceId).Select(n => n.Node_ID));
			dataContext.Nodes.InsertOnSubmit(new Node
			{
				UI_ID = objectType.FullName,
				Node_ID = nodeId,
				NameSpace_ID = namespaceId,
				Name = name,
				Description = description,
				Parent_UI_ID = owner.UiId,
				Parent_Node_ID = owner.NodeId,
				Parent_NameSpace_ID = owner.NamespaceId,
				IsSystemGenerated = true,
				CreatedTimeStamp = DateTime.Now,
				Modified_TimeStamp = DateTime.Now
			});
			return nodeId;
		}

		/// <summary>One more than the highest id stored or waiting to be inserted, 1 when there is none.</summary>
		private static short NextId(IQueryable<short> storedIds, IEnumerable<short> pendingIds)
		{
			short stored = storedIds.Max(id => (short?)id) ?? 0;
			return (short)(Math.Max(stored, pendingIds.DefaultIfEmpty((short)0).Max()) + 1);
		}

		private static IEnumerable<T> Pending<T>(PremisysDataContext dataContext)
		{
			return dataContext.GetChangeSet().Inserts.OfType<T>();
		}

		/// <summary>
		/// Creates a procedure on the controller holding one action group (prefix 0) with a door mode
		/// action per (door ACR id, mode) pair; returns the procedure id.
		/// </summary>
		private static short CreateProcedure(PremisysDataContext dataContext, Owner owner, short scpId, string name, string description,
			IEnumerable<Tuple<short, short>> doorModes)
		{
			short procedureId = CreateNode(dataContext, owner, typeof(TriggerProcedure), name, description);
			short procedureIndex = NextId(dataContext.GlobalProcedures.Where(p => p.SCP_ID == scpId && p.SCP_Procedure_Index.HasValue)
				.Select(p => p.SCP_Procedure_Index.Value),
				Pending<GlobalProcedure>(dataContext).Where(p => p.SCP_ID == scpId).Select(p => p.SCP_Procedure_Index ?? (short)0));
			dataContext.GlobalProcedures.InsertOnSubmit(new GlobalProcedure
			{
				GlobalProcedure_ID = procedureId,
				IsCrossController = false,
				SCP_ID = scpId,
				SCP_Procedure_Index = procedureIndex
			});

			short groupId = CreateNode(dataContext, owner, typeof(TriggerActionGroup), name, description);
			dataContext.GlobalActionGroups.InsertOnSubmit(new GlobalActionGroup
			{
				GlobalActionGroup_ID = groupId,
				IsCrossController = false,
				ScpId = scpId,
				IsEnabled = true
			});
			dataContext.GlobalProcedureActionGroups.InsertOnSubmit(new GlobalProcedureActionGroup
			{
				GlobalProcedure_ID = procedureId,
				GlobalActionGroup_ID = groupId,
				ActionPrefixValue = 0
			});

			short sequence = 0;
			foreach (var doorMode in doorModes)
			{
				short actionId = CreateNode(dataContext, owner, typeof(TriggerAction), name, description);
				// An ACR mode action names the door in Argument2 and the mode in Argument3.
				dataContext.GlobalActions.InsertOnSubmit(new GlobalAction
				{
					GlobalAction_ID = actionId,
					Namespace_ID = DoorNamespaceId,
					SCPActionType_ID = (short)ActionTypes.ACRModeControl,
					SCP_ID = scpId,
					Argument2 = doorMode.Item1,
					Argument3 = doorMode.Item2,
					IsControllerSelectionAutomatic = true
				});
				dataContext.GlobalActionControllers.InsertOnSubmit(new GlobalActionController { GlobalAction_ID = actionId, Controller_ID = scpId });
				dataContext.GlobalActionGroupActions.InsertOnSubmit(new GlobalActionGroupAction
				{
					GlobalActionGroupAction_ID = actionId,
					GlobalActionGroup_ID = groupId,
					GlobalAction_ID = actionId,
					ActionTypeNamespaceId = DoorNamespaceId,
					SequenceNumber = sequence++
				});
			}

			return procedureId;
		}

		/// <summary>Creates a trigger on the controller that runs the procedure on the given transactions.</summary>
		private static void CreateTrigger(PremisysDataContext dataContext, Owner owner, short scpId, string name, short procedureId,
			MercurySCPTransSrcType sourceType, short sourceNamespaceId, short sourceItemId, short transactionType, long codeMap, short? timeZoneId)
		{
			short triggerId = CreateNode(dataContext, owner, typeof(Trigger), name, name);
			short triggerIndex = NextId(dataContext.GlobalTriggers.Where(t => t.SCP_ID == scpId && t.SCP_Trigger_Index.HasValue)
				.Select(t => t.SCP_Trigger_Index.Value),
				Pending<GlobalTrigger>(dataContext).Where(t => t.SCP_ID == scpId).Select(t => t.SCP_Trigger_Index ?? (short)0));
			dataContext.GlobalTriggers.InsertOnSubmit(new GlobalTrigger
			{
				GlobalTrigger_ID = triggerId,
				IsCrossController = false,
				SCP_ID = scpId,
				SCP_Trigger_Index = triggerIndex,
				ExecuteActionGroup = false,
				GlobalProcedure_ID = procedureId,
				SourceType_ID = (short)sourceType,
				SourceNamespace_ID = sourceNamespaceId,
				SourceItem_ID = sourceItemId,
				TransactionType_ID = transactionType,
				CodeMap = codeMap,
				TimeZone_ID = timeZoneId,
				IsControllerSelectionAutomatic = true
			});
			dataContext.GlobalTriggerControllers.InsertOnSubmit(new GlobalTriggerController { GlobalTrigger_ID = triggerId, SCP_ID = scpId });
		}
	}
}
