/*
 * Records card changes as journal entries in the access-control database, each written through one
 * stored-procedure call in LogCardChange. An instance snapshots a card's active state, NDE
 * function, NDE site code, group names and door names at construction; JournalChanges later
 * compares that snapshot with final values and writes one entry per difference. The static
 * Journal* methods write entries for single events such as a card add, delete, activation or
 * credential command. Each method takes an optional PremisysDataContext: when one is given the
 * caller keeps ownership and it is passed down unchanged, otherwise the method opens its own
 * through GetDataContext and disposes it at the end.
 */
using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Data.Linq;
using System.Linq;
using TelmeVan.Cardholders;
using TelmeVan.Common.Enums;
using TelmeVan.Common.Properties;
using TelmeVan.Premisys;

namespace TelmeVan.Common.JournalHandlers
{
    using Resources = TelmeVan.Common.Properties.Resources;

	/// <summary>
	/// Holds the "before" state of one card so JournalChanges can compute what was added, removed
	/// or changed.
	/// </summary>
	public class CardJournalHandler
	{
		/// <summary>
		/// Chooses the wording of the delete entry written by JournalCardDelete.
		/// </summary>
		public enum CardDeleteSource
		{
			DeleteCard,
			DeleteCardholder
		}

		private readonly long _cardholderId;

		private readonly long _cardNumber;

		private readonly string _initialNdeFunction;

		private readonly int? _initialNdeSiteCode;

		private readonly IReadOnlyList<string> _initialGroupAssignments;

		private readonly IReadOnlyList<string> _initialAcrAssignments;

		private readonly bool _initialActiveState;

		/// <summary>
		/// Fallback connection string, used by GetDataContext only when AppContext.One is not
		/// initialized; it is static, so one value is shared by every caller in the process.
		/// </summary>
		private static string DbConnectionString
		{
			get;
			set;
		}

		public static void SetAlternativeDbConnectionString(string connectString)
		{
			CardJournalHandler.DbConnectionString = connectString;
		}

		/// <summary>
		/// The incoming lists are copied into new lists, so later changes to the caller's lists do
		/// not alter the snapshot; a null list becomes an empty one.
		/// </summary>
		public CardJournalHandler(long cardholderId, long cardNumber, List<string> initialGroups, List<string> initialDoors, string initialNdeFunction, int? initialNdeSiteCode, bool isEnabled)
		{
			this._cardholderId = cardholderId;
			this._cardNumber = cardNumber;
			List<string> groupAssignments = new List<string>();
			if (initialGroups != null && initialGroups.Any<string>())
			{
				groupAssignments.AddRange(initialGroups);
			}
			this._initialGroupAssignments = groupAssignments;
			List<string> acrAssignments = new List<string>();
			if (initialDoors != null && initialDoors.Any<string>())
			{
				acrAssignments.AddRange(initialDoors);
			}
			this._initialAcrAssignments = acrAssignments;
			this._initialNdeFunction = initialNdeFunction;
			// A site code of -1 is stored as null, meaning no site code; JournalChanges maps a
			// final -1 the same way, so -1 before and -1 after writes no entry.
			this._initialNdeSiteCode = initialNdeSiteCode == -1 ? null : initialNdeSiteCode;
			this._initialActiveState = isEnabled;
		}

		/// <summary>
		/// Writes only the differences between the snapshot and the final values. Activation is
		/// always checked; NDE function and site code only when isNdeLicensed; groups and doors
		/// only when isPremisysId is false. newCardholder is not read here.
		/// </summary>
		public void JournalChanges(string userName, Guid? userId, List<string> finalGroups, List<string> finalDoors, string finalNdeFunction, int? finalNdeSiteCode, bool finalActiveState, bool newCardholder, bool isPremisysId, bool isNdeLicensed, PremisysDataContext db = null)
		{
			// One timestamp is taken up front so every entry written by this call carries the same
			// modification time.
			DateTime now = DateTime.Now;
			// When this method opens the context itself, that one context is passed to every
			// helper below, so they reuse it and none of them opens or disposes its own.
			bool ownsContext = false;
			if (db == null)
			{
				db = CardJournalHandler.GetDataContext();
				ownsContext = true;
			}
			// At most one activation entry is written, and only when the enabled flag actually
			// flipped; an unchanged state writes nothing.
			if (finalActiveState && !this._initialActiveState)
			{
				CardJournalHandler.JournalCardActivation(userName, userId, this._cardholderId, this._cardNumber, true, now, db);
			}
			else if (this._initialActiveState && !finalActiveState)
			{
				CardJournalHandler.JournalCardActivation(userName, userId, this._cardholderId, this._cardNumber, false, now, db);
			}
			// A Premisys ID skips all NDE, group and door journaling; only the activation change
			// above is recorded.
			if (!isPremisysId)
			{
				if (isNdeLicensed)
				{
					// Three mutually exclusive cases: null to a value is "set", a value to null is
					// "cleared", one value to a different value is "changed"; null to null or an
					// equal value writes nothing.
					if (this._initialNdeFunction == null && finalNdeFunction != null)
					{
						CardJournalHandler.LogCardChange(userName, userId, this._cardholderId, this._cardNumber, string.Format("{0} '{1}'", Resources.SetNdeFunctionTo, finalNdeFunction), now, db);
					}
					else if (this._initialNdeFunction != null && finalNdeFunction == null)
					{
						CardJournalHandler.LogCardChange(userName, userId, this._cardholderId, this._cardNumber, Resources.ClearedNdeFunction, now, db);
					}
					else if (this._initialNdeFunction != null && this._initialNdeFunction != finalNdeFunction)
					{
						CardJournalHandler.LogCardChange(userName, userId, this._cardholderId, this._cardNumber, string.Format("{0} '{1}' {2} '{3}'", new object[] { Resources.ChangedNdeFunctionFrom, this._initialNdeFunction, Resources.To, finalNdeFunction }), now, db);
					}
					// Mirrors the constructor's mapping so both sides of the comparison use null
					// for no site code.
					if (finalNdeSiteCode == -1)
					{
						finalNdeSiteCode = null;
					}
					if (!this._initialNdeSiteCode.HasValue && finalNdeSiteCode.HasValue)
					{
						CardJournalHandler.LogCardChange(userName, userId, this._cardholderId, this._cardNumber, string.Format("{0} {1}", Resources.SetNdeSiteCodeTo, finalNdeSiteCode), now, db);
					}
					else if (this._initialNdeSiteCode.HasValue && !finalNdeSiteCode.HasValue)
					{
						CardJournalHandler.LogCardChange(userName, userId, this._cardholderId, this._cardNumber, Resources.CleardNdeSiteCode, now, db);
					}
					else if (this._initialNdeSiteCode.HasValue)
					{
						int? initialCode = this._initialNdeSiteCode;
						int? finalCode = finalNdeSiteCode;
						// Written-out nullable equality: the codes count as equal only when both
						// values and both HasValue flags match. Example: initial 12, final 15
						// gives one entry formatted as ChangedNdeSiteCodeFrom '12' To '15'.
						if (!(initialCode.GetValueOrDefault() == finalCode.GetValueOrDefault() & initialCode.HasValue == finalCode.HasValue))
						{
							CardJournalHandler.LogCardChange(userName, userId, this._cardholderId, this._cardNumber, string.Format("{0} '{1}' {2} '{3}'", new object[] { Resources.ChangedNdeSiteCodeFrom, this._initialNdeSiteCode, Resources.To, finalNdeSiteCode }), now, db);
						}
					}
				}
				// A null final list is treated as empty, so every initial group is then journaled
				// as removed.
				finalGroups = finalGroups ?? new List<string>();
				// Set difference by name. Example: initial {A, B}, final {B, C} writes an add for
				// C and a remove for A. A name that appears twice in the final list and not in the
				// snapshot is journaled twice.
				foreach (string addedGroup in
					from f in finalGroups
					where !this._initialGroupAssignments.Contains(f)
					select f)
				{
					CardJournalHandler.JournalAccessGroupAdd(userName, userId, this._cardholderId, this._cardNumber, addedGroup, now, db);
				}
				foreach (string removedGroup in
					from i in this._initialGroupAssignments
					where !finalGroups.Contains(i)
					select i)
				{
					CardJournalHandler.JournalAccessGroupRemove(userName, userId, this._cardholderId, this._cardNumber, removedGroup, now, db);
				}
				finalDoors = finalDoors ?? new List<string>();
				foreach (string addedDoor in
					from f in finalDoors
					where !this._initialAcrAssignments.Contains(f)
					select f)
				{
					// Door names are resolved to AcrDetails so the entry can include the door type
					// label; a null result is shown as Unknown by JournalAcrAssignmentAdd.
					AcrDetails details = AcrDetails.GetDetails(addedDoor, db);
					CardJournalHandler.JournalAcrAssignmentAdd(userName, userId, this._cardholderId, this._cardNumber, details, now, db);
				}
				foreach (string removedDoor in
					from i in this._initialAcrAssignments
					where !finalDoors.Contains(i)
					select i)
				{
					AcrDetails acrDetail = AcrDetails.GetDetails(removedDoor, db);
					CardJournalHandler.JournalAcrAssignmentRemove(userName, userId, this._cardholderId, this._cardNumber, acrDetail, now, db);
				}
			}
			// Disposal happens only for a context this method created; a context supplied by the
			// caller stays open.
			if (ownsContext)
			{
				db.Dispose();
			}
		}

		/// <summary>
		/// Single point where journal entries are written; every other journaling method ends here.
		/// Either userId or userName must be supplied, otherwise it throws before any database
		/// access. modDate may be null and is passed on to the stored procedure unchanged.
		/// </summary>
		private static void LogCardChange(string userName, Guid? userId, long? cardholderId, long cardNumber, string changeDetail, DateTime? modDate = null, PremisysDataContext db = null)
		{
			if (!userId.HasValue && userName == null)
			{
				throw new ArgumentNullException("The LogCardChange method requires either a userId or userName parameter be supplied");
			}
			bool ownsContext = false;
			if (db == null)
			{
				db = CardJournalHandler.GetDataContext();
				ownsContext = true;
			}
			db.ID_CardJournalEntryCreate(cardNumber, cardholderId, userId, userName, modDate, changeDetail);
			if (ownsContext)
			{
				db.Dispose();
			}
		}

		/// <summary>
		/// Prefers the connection string from the initialized application context; otherwise falls
		/// back to the static string set through SetAlternativeDbConnectionString.
		/// </summary>
		private static PremisysDataContext GetDataContext()
		{
			if (AppContext.One.IsInitialized)
			{
				return new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);
			}
			// With no initialized context and no fallback string there is nowhere to connect, so
			// the call fails here.
			if (string.IsNullOrEmpty(CardJournalHandler.DbConnectionString))
			{
				throw new ApplicationException("No database connection string is defined");
			}
			try
			{
				return new PremisysDataContext(CardJournalHandler.DbConnectionString);
			}
			catch (Exception)
			{
				// Any failure while constructing the context is replaced by an
				// ApplicationException whose message shows the connection string wrapped in double
				// quotes ({0} is one quote character).
				throw new ApplicationException(string.Format("A database connection cannot be established using the supplied connection string {0}{1}{0}", new string('\"', 1), CardJournalHandler.DbConnectionString));
			}
		}

		private static string GetAccessGroupName(short accessGroupId, PremisysDataContext db)
		{
			bool ownsContext = false;
			if (db == null)
			{
				db = CardJournalHandler.GetDataContext();
				ownsContext = true;
			}
			// Looks up the group by id in the global access-group namespace. SingleOrDefault
			// throws if more than one node matches; no match gives null, which becomes
			// Resources.UnknownAccessGroup.
			Node node = db.Nodes.SingleOrDefault<Node>((Node n) => n.NameSpace_ID == NameSpaceIdEnum.AccessGroupGlobal && n.Node_ID == accessGroupId);
			string name = (node == null ? Resources.UnknownAccessGroup : node.Name);
			if (ownsContext)
			{
				db.Dispose();
			}
			return name;
		}

		/// <summary>
		/// Maps the reader's namespace id to a display label taken from resources; a null argument
		/// or any id not listed returns Resources.Unknown.
		/// </summary>
		private static string GetAcrTypeName(AcrDetails acrInfo)
		{
			if (acrInfo == null)
			{
				return Resources.Unknown;
			}
			switch (acrInfo.NamespaceId)
			{
				case 170:
				{
					return Resources.OfflineDoor;
				}
				case 184:
				{
					return Resources.OnlineSC;
				}
				case 182:
				{
					return Resources.OnlineNDE;
				}
				case 212:
				{
					return Resources.OnlineCTE;
				}
				case 186:
				{
					return Resources.OnlineLE;
				}
				default:
				{
					return Resources.Unknown;
				}
			}
		}

		private static AcrDetails GetAcrDetails(short acrId, PremisysDataContext db)
		{
			bool ownsContext = false;
			if (db == null)
			{
				db = CardJournalHandler.GetDataContext();
				ownsContext = true;
			}
			AcrDetails details = AcrDetails.GetDetails(acrId, db);
			if (ownsContext)
			{
				db.Dispose();
			}
			return details;
		}

		/// <summary>
		/// If no time is given, one is taken here and used for both entries, the added-card entry
		/// and then the activation entry.
		/// </summary>
		public static void JournalCardAdd(string userName, Guid? userId, long? cardholderId, long cardNumber, bool enabled, bool newCardholder, DateTime? modDate = null, PremisysDataContext db = null)
		{
			string changeDetail = Resources.AddedCard;
			if (newCardholder)
			{
				// A new cardholder appends the NewCardholder text in parentheses after the
				// AddedCard text.
				changeDetail = string.Format("{0} ({1})", changeDetail, Resources.NewCardholder);
			}
			if (!modDate.HasValue)
			{
				modDate = DateTime.Now;
			}
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, changeDetail, modDate, db);
			CardJournalHandler.JournalCardActivation(userName, userId, cardholderId, cardNumber, enabled, modDate, db);
		}

		/// <summary>
		/// Writes entries in this order: added card, activation, each group, then, only when
		/// isNdeEnabled, each NDE lock, the NDE function and the NDE site code. A Premisys ID stops
		/// after the activation entry.
		/// </summary>
		public static void JournalCardAdd(string userName, Guid? userId, long? cardholderId, long cardNumber, List<string> groups, List<short> ndeLocks, string ndeFunction, int? ndeSiteCode, bool enabled, bool newCardholder, bool isPremisysId, bool isNdeEnabled, DateTime? modDate = null, PremisysDataContext db = null)
		{
			// Defaulted before the first call so every entry of this add shares one timestamp
			// instead of each helper using its own.
			modDate = modDate ?? DateTime.Now;
			CardJournalHandler.JournalCardAdd(userName, userId, cardholderId, cardNumber, enabled, newCardholder, modDate, db);
			if (isPremisysId)
			{
				return;
			}
			if (groups != null && groups.Any<string>())
			{
				foreach (string group in groups)
				{
					CardJournalHandler.JournalAccessGroupAdd(userName, userId, cardholderId, cardNumber, group, modDate, db);
				}
			}
			if (!isNdeEnabled)
			{
				return;
			}
			if (ndeLocks != null && ndeLocks.Any<short>())
			{
				foreach (short ndeLock in ndeLocks)
				{
					CardJournalHandler.JournalAcrAssignmentAdd(userName, userId, cardholderId, cardNumber, ndeLock, modDate, db);
				}
			}
			// Null and empty functions are both skipped, so no "set" entry is written for them.
			if (!string.IsNullOrEmpty(ndeFunction))
			{
				CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, string.Format("{0} '{1}'", Resources.SetNdeFunctionTo, ndeFunction), modDate, db);
			}
			if (ndeSiteCode.HasValue)
			{
				CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, string.Format("{0} {1}", Resources.SetNdeSiteCodeTo, ndeSiteCode), modDate, db);
			}
		}

		public static void JournalAccessGroupAdd(string userName, Guid? userId, long? cardholderId, long cardNumber, string groupName, DateTime? modDate = null, PremisysDataContext db = null)
		{
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, string.Format("{0} '{1}'", Resources.AddedGroup, groupName), modDate, db);
		}

		/// <summary>
		/// Overload by id: the name is resolved first, falling back to UnknownAccessGroup when no
		/// node matches.
		/// </summary>
		public static void JournalAccessGroupAdd(string userName, Guid? userId, long? cardholderId, long cardNumber, short groupId, DateTime? modDate = null, PremisysDataContext db = null)
		{
			string accessGroupName = CardJournalHandler.GetAccessGroupName(groupId, db);
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, string.Format("{0} '{1}'", Resources.AddedGroup, accessGroupName), modDate, db);
		}

		public static void JournalAccessGroupRemove(string userName, Guid? userId, long? cardholderId, long cardNumber, string groupName, DateTime? modDate = null, PremisysDataContext db = null)
		{
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, string.Format("{0} '{1}'", Resources.RemovedGroup, groupName), modDate, db);
		}

		public static void JournalAccessGroupRemove(string userName, Guid? userId, long? cardholderId, long cardNumber, short groupId, DateTime? modDate = null, PremisysDataContext db = null)
		{
			string accessGroupName = CardJournalHandler.GetAccessGroupName(groupId, db);
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, string.Format("{0} '{1}'", Resources.RemovedGroup, accessGroupName), modDate, db);
		}

		public static void JournalAcrAssignmentAdd(string userName, Guid? userId, long? cardholderId, long cardNumber, AcrDetails acrInfo, DateTime? modDate = null, PremisysDataContext db = null)
		{
			string acrTypeName = CardJournalHandler.GetAcrTypeName(acrInfo);
			string name = (acrInfo == null ? Resources.Unknown : acrInfo.Name);
			// Placeholders are out of order on purpose: the text reads action, then type label,
			// then the quoted name, e.g. Added OnlineNDE 'Front Door'.
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, string.Format("{0} {2} '{1}'", Resources.Added, name, acrTypeName), modDate, db);
		}

		/// <summary>
		/// Resolves the reader by id, then reuses the AcrDetails overload, so both overloads
		/// produce the same text.
		/// </summary>
		public static void JournalAcrAssignmentAdd(string userName, Guid? userId, long? cardholderId, long cardNumber, short acrId, DateTime? modDate = null, PremisysDataContext db = null)
		{
			AcrDetails acrDetail = CardJournalHandler.GetAcrDetails(acrId, db);
			CardJournalHandler.JournalAcrAssignmentAdd(userName, userId, cardholderId, cardNumber, acrDetail, modDate, db);
		}

		public static void JournalAcrAssignmentRemove(string userName, Guid? userId, long? cardholderId, long cardNumber, AcrDetails acrInfo, DateTime? modDate = null, PremisysDataContext db = null)
		{
			string acrTypeName = CardJournalHandler.GetAcrTypeName(acrInfo);
			string name = (acrInfo == null ? Resources.Unknown : acrInfo.Name);
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, string.Format("{0} {2} '{1}'", Resources.Removed, name, acrTypeName), modDate, db);
		}

		public static void JournalAcrAssignmentRemove(string userName, Guid? userId, long? cardholderId, long cardNumber, short acrId, DateTime? modDate = null, PremisysDataContext db = null)
		{
			AcrDetails acrDetail = CardJournalHandler.GetAcrDetails(acrId, db);
			CardJournalHandler.JournalAcrAssignmentRemove(userName, userId, cardholderId, cardNumber, acrDetail, modDate, db);
		}

		/// <summary>
		/// Only DeleteCardholder changes the text; DeleteCard uses DeletedCard.
		/// </summary>
		public static void JournalCardDelete(string userName, Guid? userId, long? cardholderId, long cardNumber, CardJournalHandler.CardDeleteSource deleteSource, DateTime? modDate = null, PremisysDataContext db = null)
		{
			string changeDetail = Resources.DeletedCard;
			if (deleteSource == CardJournalHandler.CardDeleteSource.DeleteCardholder)
			{
				changeDetail = Resources.DeletedCardholder;
			}
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, changeDetail, modDate, db);
		}

		/// <summary>
		/// Writes CardActivated or CardDeactivated unconditionally; callers decide whether the
		/// state really changed.
		/// </summary>
		public static void JournalCardActivation(string userName, Guid? userId, long? cardholderId, long cardNumber, bool active, DateTime? modDate = null, PremisysDataContext db = null)
		{
			string changeDetail = (active ? Resources.CardActivated : Resources.CardDeactivated);
			CardJournalHandler.LogCardChange(userName, userId, cardholderId, cardNumber, changeDetail, modDate, db);
		}

		/// <summary>
		/// Resolves the door or door-group name and the cardholder of the assigned card, then
		/// journals Add, Block and Replace commands; any other command value writes nothing.
		/// </summary>
		public static void JournalCredentialCommand(string userName, Guid? userId, CredentialCommand command, DateTime? modDate = null, PremisysDataContext db = null)
		{
			bool ownsContext = false;
			if (db == null)
			{
				db = CardJournalHandler.GetDataContext();
				ownsContext = true;
			}
			string residentDoorOrResidentDoorGroupName = CardJournalHandler.GetResidentDoorOrResidentDoorGroupName(command, db);
			// The cardholder of the card being assigned is looked up by its card number before the
			// switch, so this lookup runs even for commands that journal nothing.
			long cardBeingAssignedCardHolderId = Cardholder.LookupByCardNumber(command.CredentialAssignment);
			switch ((TelmeVan.Common.Enums.Command)command.Command)
			{
				case TelmeVan.Common.Enums.Command.Add:
				{
					CardJournalHandler.JournalCredentialCommand(userName, userId, command.CredentialNumber, command.CardHolder_ID, command.CredentialAssignment, cardBeingAssignedCardHolderId, TelmeVan.Common.Enums.Command.Add, residentDoorOrResidentDoorGroupName, modDate, db);
					break;
				}
				case TelmeVan.Common.Enums.Command.Block:
				{
					CardJournalHandler.JournalCredentialCommand(userName, userId, command.CredentialNumber, command.CardHolder_ID, command.CredentialAssignment, cardBeingAssignedCardHolderId, TelmeVan.Common.Enums.Command.Block, residentDoorOrResidentDoorGroupName, modDate, db);
					break;
				}
				case TelmeVan.Common.Enums.Command.Replace:
				{
					CardJournalHandler.JournalCredentialCommand(userName, userId, command.CredentialNumber, command.CardHolder_ID, command.CredentialAssignment, cardBeingAssignedCardHolderId, TelmeVan.Common.Enums.Command.Replace, residentDoorOrResidentDoorGroupName, modDate, db);
					break;
				}
			}
			if (ownsContext)
			{
				db.Dispose();
			}
		}

		/// <summary>
		/// An AssignmentType of 1 resolves a resident door by DoorId; any other value resolves a
		/// resident door group through its ResidentDoorGroupNoTourId. First throws if no node
		/// matches, so an unknown assignment id fails the whole command.
		/// </summary>
		private static string GetResidentDoorOrResidentDoorGroupName(CredentialCommand command, PremisysDataContext db)
		{
			if (command.AssignmentType != 1)
			{
				var groupNode = (
					from x in db.Nodes
					where (int)x.NameSpace_ID == NameSpaceIdEnum.ResidentDoorGroup
					join @group in db.ResidentDoorGroups on x.Node_ID equals @group.ResidentDoorGroupId
					select new { node = x, @group }).First(x => (int)x.group.ResidentDoorGroupNoTourId == (int)command.AssignmentId).node;
				return groupNode.Name;
			}
			var doorNode = (
				from x in db.Nodes
				where (int)x.NameSpace_ID == NameSpaceIdEnum.ResidentDoor
				join acr in db.AccessControlReaders on x.Node_ID equals acr.ACR_ID
				select new { node = x, acr }).First(x => (int)x.acr.DoorId == command.AssignmentId).node;
			return doorNode.Name;
		}	
			
		/// <summary>
		/// Writes a pair of entries for Add and Block: one on the programmed card naming the
		/// assigned card, one on the assigned card as resident access. Replace becomes two
		/// recursive calls; any other command returns without writing.
		/// </summary>
		private static void JournalCredentialCommand(string userName, Guid? userId, long cardBeingProgrammedCardNumber, long cardBeingProgrammedCardHolderId, long cardBeingAssignedCardNumber, long cardBeingAssignedCardHolderId, TelmeVan.Common.Enums.Command command, string doorOrGroupName, DateTime? modDate = null, PremisysDataContext db = null)
		{
			string commandText;
			switch (command)
			{
				case TelmeVan.Common.Enums.Command.Add:
				{
					commandText = Resources.Command_Text_Added;
					break;
				}
				case TelmeVan.Common.Enums.Command.Block:
				{
					commandText = Resources.Command_Text_Blocked;
					break;
				}
				case TelmeVan.Common.Enums.Command.Replace:
				{
					// Replace is journalled as two entries: a Block of the card being assigned,
					// then an Add of the card being programmed onto itself. Both pass the
					// caller's userName and userId.
					CardJournalHandler.JournalCredentialCommand(userName, userId, cardBeingProgrammedCardNumber, cardBeingProgrammedCardHolderId, cardBeingAssignedCardNumber, cardBeingAssignedCardHolderId, TelmeVan.Common.Enums.Command.Block, doorOrGroupName, modDate, db);
					CardJournalHandler.JournalCredentialCommand(userName, userId, cardBeingProgrammedCardNumber, cardBeingProgrammedCardHolderId, cardBeingProgrammedCardNumber, cardBeingProgrammedCardHolderId, TelmeVan.Common.Enums.Command.Add, doorOrGroupName, modDate, db);
					return;
				}
				default:
				{
					return;
				}
			}
			// The entry on the programmed card uses its own cardholder id and card number, with
			// the assigned card number, the command text and the door or group name filling
			// Card__0___1__On__2_.
			CardJournalHandler.LogCardChange(userName, userId, cardBeingProgrammedCardHolderId, cardBeingProgrammedCardNumber, string.Format(Resources.Card__0___1__On__2_, cardBeingAssignedCardNumber, commandText, doorOrGroupName), modDate, db);
			// The second entry goes to the assigned card's own cardholder and number, so both
			// cards' journals show the command. For the Add half of a Replace both cards are the
			// same, so both entries land on the programmed card.
			CardJournalHandler.LogCardChange(userName, userId, cardBeingAssignedCardHolderId, cardBeingAssignedCardNumber, string.Format(Resources.Resident_Access__0__On__1_, commandText, doorOrGroupName), modDate, db);
		}
	}
}
