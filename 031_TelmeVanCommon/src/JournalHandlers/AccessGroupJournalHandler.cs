/*
 * Records audit journal entries for an access group. The constructor snapshots the group's name
 * and its reader-to-time-zone assignments, flattened from several id maps into comparable
 * AcrTimeZoneAssignment values. JournalChanges rebuilds the same list from the edited maps and
 * compares it with that snapshot. It then writes entries for creation or rename and for each
 * added, changed or removed assignment through LogAccessGroupChange, using one timestamp. The
 * constructor must therefore receive the pre-edit state and JournalChanges the post-edit state,
 * while JournalEdit and JournalDelete write a single entry with no snapshot.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.Common.JournalHandlers
{
	public class AccessGroupJournalHandler
	{
		/// <summary>
		/// Pre-edit snapshot; JournalChanges compares against it by value, through the Equals
		/// override, not by reference.
		/// </summary>
		private readonly IReadOnlyList<AcrTimeZoneAssignment> _initialAssignments;
		private readonly string _initialGroupName;
		private readonly short _accessGroupId;

		public AccessGroupJournalHandler(short accessGroupId,
			string groupName,
			Dictionary<short, string> acrMap,
			Dictionary<short, string> ndeAcrMap,
			Dictionary<short, string> timeZoneMap,
			Dictionary<short, string> ndeTimeZoneMap,
			Dictionary<short, Tuple<string, short>> elevatorFloorMap,
			Dictionary<short, short> doorAssignments,
			Dictionary<short, short> ralvariaAssignments,
			Dictionary<short, Dictionary<short, short>> elevatorAssignments,
			Dictionary<short, short> ndeAssignments)
		{
			_accessGroupId = accessGroupId;
			_initialGroupName = groupName;
			_initialAssignments = BuildAssignmentsFromMaps(acrMap, ndeAcrMap, timeZoneMap, ndeTimeZoneMap, elevatorFloorMap, doorAssignments,
				ralvariaAssignments, elevatorAssignments, ndeAssignments);
				
		}

		public void JournalChanges(string userName, Guid userId,
			string groupName,
			Dictionary<short, string> acrMap,
			Dictionary<short, string> ndeAcrMap,
			Dictionary<short, string> timeZoneMap,
			Dictionary<short, string> ndeTimeZoneMap,
			Dictionary<short, Tuple<string, short>> elevatorFloorMap,
			Dictionary<short, short> doorAssignments,
			Dictionary<short, short> ralvariaAssignments,
			Dictionary<short, Dictionary<short, short>> elevatorAssignments,
			Dictionary<short, short> ndeAssignments)
		{
			var finalAssignments = BuildAssignmentsFromMaps(acrMap, ndeAcrMap, timeZoneMap, ndeTimeZoneMap, elevatorFloorMap, doorAssignments,
				ralvariaAssignments, elevatorAssignments, ndeAssignments);
			// Both directions are checked, so additions and removals both count. Membership is
			// tested as a set, so a duplicate entry alone would not register as a change.
			var somethingChanged = groupName != _initialGroupName || _initialAssignments.Any(ia => !finalAssignments.Contains(ia)) ||
			                   finalAssignments.Any(fa => !_initialAssignments.Contains(fa));
			// Don't log anything if nothing changed
			if (!somethingChanged)
				return;
			// A group that had no assignments when the handler was built is treated as newly
			// created. Its first entry is then the creation message instead of a rename message.
			var changeType = JournalModType.Add;
			if (_initialAssignments.Any())
				changeType = JournalModType.Change;
			// Every entry written by this call shares this one timestamp, so the entries for one
			// edit can be grouped together.
			var modDate = DateTime.Now;
			using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				if (changeType == JournalModType.Add)
				{
					LogAccessGroupChange(userName: userName, userId: userId,
						accessGroupId: _accessGroupId, accessGroupName: groupName,
						changeDetail: Properties.Resources.CreatedAccessGroup, modDate: modDate);
				}
				else if (groupName != _initialGroupName)
				{
					var changeDetail = $"{Properties.Resources.AccessGroupNameChanged} '{_initialGroupName}' {Properties.Resources.To} '{groupName}'";
					LogAccessGroupChange(userName: userName, userId: userId, accessGroupId: _accessGroupId, accessGroupName: groupName,
						changeDetail: changeDetail, modDate: modDate, db: db);
				}


				// We need to figure out exact changes: existing change, entirely new AssignedRty (add), removed AssignedRty (remove)
				var finalAssignmentsList = _initialAssignments.ToList();
				// Join hashes with GetHashCode and matches with Equals. An exact match needs the
				// same reader name and ID, the same namespace and the same time zone name and ID.
				var exactMatches = _initialAssignments.Join(finalAssignments, i => i, f => f, (i, f) => i).ToList();
				// After this, the list holds only initial assignments without an exact match.
				// These are the candidates for a change or a removal.
				finalAssignmentsList.RemoveAll(i => exactMatches.Contains(i));
				var finalAssignmentsListForInitialList = finalAssignments.ToList();
				// Holds final assignments without an exact match, which are the candidates for a
				// change or an addition.
				finalAssignmentsListForInitialList.RemoveAll(f => exactMatches.Contains(f));

				foreach (var fa in finalAssignmentsListForInitialList)
				{
					// Pairing uses AcrName alone, which includes the reader ID but not the
					// namespace. For example, initial 'Front (ID: 4)' on 'Day (ID: 2)' and final
					// 'Front (ID: 4)' on 'Night (ID: 3)' have no exact match, so this logs a
					// change from Day to Night.
					var assignment = finalAssignmentsList.FirstOrDefault(i => i.AcrName == fa.AcrName);
					if (assignment != null)
					{
						var changeDetail =
							$"{Properties.Resources.AcrChange1} '{fa.AcrName}' {Properties.Resources.AcrChange2} '{assignment.TimeZoneName}' {Properties.Resources.To} '{fa.TimeZoneName}'";
						LogAccessGroupChange(userName: userName, userId: userId,
							accessGroupId: _accessGroupId, accessGroupName: groupName,
							changeDetail: changeDetail, modDate: modDate, db: db);
						// Removing the paired initial entry stops it from being reported as
						// removed below. It also stops it from pairing with a second final entry.
						finalAssignmentsList.Remove(assignment);
					}
					else
					{
						var changeDetail = $"'{(fa.AcrName)}' {Properties.Resources.AcrAdded} '{(fa.TimeZoneName)}'";
						LogAccessGroupChange(userName: userName, userId: userId,
							accessGroupId: _accessGroupId, accessGroupName: groupName,
							changeDetail: changeDetail, modDate: modDate, db: db);
					}
				}

				// Whatever is left had no final entry with the same AcrName, so it is logged as
				// removed.
				foreach (var assignment in finalAssignmentsList)
				{
					var changeDetail = $"'{assignment.AcrName}' {Properties.Resources.AcrRemoved}";
					LogAccessGroupChange(userName: userName, userId: userId,
						accessGroupId: _accessGroupId, accessGroupName: groupName,
						changeDetail: changeDetail, modDate: modDate, db: db);
				}
			}

		}

		/// <summary>
		/// Flattens every assignment source into one list. Each source passes its own namespace id,
		/// so the same reader and time zone coming from two sources still compare as unequal.
		/// </summary>
		private List<AcrTimeZoneAssignment> BuildAssignmentsFromMaps(Dictionary<short, string> acrMap,
			Dictionary<short, string> ndeAcrMap,
			Dictionary<short, string> timeZoneMap,
			Dictionary<short, string> ndeTimeZoneMap,
			Dictionary<short, Tuple<string, short>> elevatorFloorMap,
			Dictionary<short, short> doorAssignments,
			Dictionary<short, short> ralvariaAssignments,
			Dictionary<short, Dictionary<short, short>> elevatorAssignments,
			Dictionary<short, short> ndeAssignments)
		{
			var finalList = new List<AcrTimeZoneAssignment>();

			var acrNames = acrMap.Select(d => new IndexedItem() {Id = d.Key, Name = d.Value}).ToList();
			var ndeAcrNames = ndeAcrMap.Select(l => new IndexedItem() {Id = l.Key, Name = l.Value}).ToList();
			var elevatorFloorNames = elevatorFloorMap.Select(e => new IndexedItem()
				{Id = e.Key, Name = e.Value.Item1, NamespaceId = e.Value.Item2}).ToList();
			var timeZoneNames = timeZoneMap.Select(t => new IndexedItem() {Id = t.Key, Name = t.Value}).ToList();
			var ndeTimeZoneNames = ndeTimeZoneMap.Select(t => new IndexedItem() { Id = t.Key, Name = t.Value }).ToList();

			var doorInitialAssignments = AcrTimeZoneAssignment.CreateMap(acrNames, timeZoneNames, doorAssignments, 70);
			finalList.AddRange(doorInitialAssignments);
			foreach (var kvp in elevatorAssignments)
			{
				foreach (var floorPair in kvp.Value)
				{
					// A floor absent from elevatorFloorMap is skipped. A found floor supplies its
					// own NamespaceId, and the one-entry dictionary makes CreateMap join only that
					// floor, against the non-NDE time zone names.
					var floorInfo = elevatorFloorNames.FirstOrDefault(s => s.Id == floorPair.Key);
					if (floorInfo != null)
					{
						var elevatorInitialAssignments = AcrTimeZoneAssignment.CreateMap(elevatorFloorNames, timeZoneNames,
							new Dictionary<short, short>() { {floorPair.Key, floorPair.Value} }, floorInfo.NamespaceId);
						finalList.AddRange(elevatorInitialAssignments);
					}
				}
			}
			var ralvariaInitialAssignments = AcrTimeZoneAssignment.CreateMap(acrNames, timeZoneNames, ralvariaAssignments, 165);
			finalList.AddRange(ralvariaInitialAssignments);
			// NDE assignments are resolved against their own reader and time zone name maps, not
			// the general ones.
			var ndeInitialAssignments = AcrTimeZoneAssignment.CreateMap(ndeAcrNames, ndeTimeZoneNames, ndeAssignments, 170);
			finalList.AddRange(ndeInitialAssignments);
			return finalList;
		}

		/// <summary>
		/// Logs an Edit change to an AccessGroup
		/// </summary>
		/// <param name="accessGroupId">The edited AccessGroup Id.</param>
		/// <param name="userName">The user name</param>
		/// <param name="userId">The user id.</param>
		/// <param name="accessGroupName">The edited AccessGroup name.</param>
		/// <param name="changeDetail">The change detail.</param>
		public static void JournalEdit(Guid userId, string userName, short accessGroupId, string accessGroupName, string changeDetail)
		{
			LogAccessGroupChange(
				userName: userName,
				userId: userId,
				accessGroupId: accessGroupId,
				accessGroupName: accessGroupName,
				changeDetail: changeDetail);
		}

		/// <summary>
		/// Logs a Delete of an AccessGroup
		/// </summary>
		/// <param name="userId">The user id.</param>
		/// <param name="userName">The user name</param>
		/// <param name="accessGroupId">The deleted AccessGroup Id.</param>
		/// <param name="accessGroupName">The deleted AccessGroup name.</param>
		public static void JournalDelete(Guid userId, string userName, short accessGroupId, string accessGroupName)
		{
			LogAccessGroupChange(
				userName: userName,
				userId: userId,
				accessGroupId: accessGroupId,
				accessGroupName: accessGroupName,
				changeDetail: string.Format(Properties.Resources.DeletedAccessGroup));
		}

		/// <summary>
		/// Logs a change to an AccessGroup
		/// </summary>
		/// <param name="accessGroupId">The AccessGroup Id.</param>
		/// <param name="userName">The user name</param>
		/// <param name="userId">The user id.</param>
		/// <param name="accessGroupName">The AccessGroup name.</param>
		/// <param name="changeDetail">The change detail.</param>
		/// <param name="modDate">The modification date (optional, current date if not set).</param>
		/// <param name="db">The datacontext.</param>
		private static void LogAccessGroupChange(string userName, Guid? userId,
			short accessGroupId, string accessGroupName,
			string changeDetail, DateTime? modDate = null, PremisysDataContext db = null)
		{
			// At least one user identity is required before anything is written.
			if (!userId.HasValue && userName == null)
			{
				throw new ArgumentNullException("The LogAccessGroupChange method requires either a userId or userName parameter be supplied");
			}
			// A context passed in by the caller stays owned by the caller. Only a context created
			// here is disposed here.
			var needToDispose = false;
			if (db == null)
			{
				db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);
				needToDispose = true;
			}
			db.ID_AccessGroupJournalEntryCreate(
				accessGroupName,
				accessGroupId,
				userId,
				userName,
				modDate,
				changeDetail);

			if (needToDispose)
			{
				db.Dispose();
			}
		}

		/// <summary>
		/// Common id/name shape used for CreateMap joins. NamespaceId is filled only for elevator
		/// floors.
		/// </summary>
		private class IndexedItem
		{
			public short Id;
			public string Name;
			public short NamespaceId;
		}

		/// <summary>
		/// Value object for one reader-to-time-zone assignment, with equality defined over name,
		/// namespace and time zone.
		/// </summary>
		private class AcrTimeZoneAssignment
		{
			public readonly string AcrName;
			private readonly short _acrNamespaceId;
			public readonly string TimeZoneName;

			private AcrTimeZoneAssignment(short acrId, string acrName, short acrNamespaceId, short timeZoneId, string timeZoneName)
			{
				// The ID suffix, as in 'Front (ID: 4)', keeps same-named readers distinct. The
				// same text appears directly in journal messages.
				AcrName = $"{acrName} (ID: {acrId})";
				_acrNamespaceId = acrNamespaceId;
				TimeZoneName = $"{timeZoneName} (ID: {timeZoneId})";
			}

			public override bool Equals(object obj)
			{
				if (!(obj is AcrTimeZoneAssignment))
					return false;
				var assignment = (AcrTimeZoneAssignment) obj;
				return ((AcrName == assignment.AcrName) &&
				        (_acrNamespaceId == assignment._acrNamespaceId) &&
				        (TimeZoneName == assignment.TimeZoneName));
			}

			/// <summary>
			/// Combines the same three fields that Equals compares, which keeps Join and Contains
			/// consistent. Multiplying by 7 before each addition makes the field order affect the
			/// result.
			/// </summary>
			public override int GetHashCode()
			{
				var hashCode = 5;
				hashCode = (hashCode * 7) + AcrName.GetHashCode();
				hashCode = (hashCode * 7) + _acrNamespaceId.GetHashCode();
				hashCode = (hashCode * 7) + TimeZoneName.GetHashCode();
				return hashCode;
			}

			/// <summary>
			/// Creates the map.
			/// </summary>
			/// <param name="acrNamesMap">The acr names map.</param>
			/// <param name="timeZoneMap">The time zone map.</param>
			/// <param name="acrTimeZoneMap">The acr time zone map.</param>
			/// <param name="namespaceId">The acr namespace id.</param>
			/// <returns></returns>
			public static List<AcrTimeZoneAssignment> CreateMap(IEnumerable<IndexedItem> acrNamesMap,
				IEnumerable<IndexedItem> timeZoneMap, Dictionary<short, short> acrTimeZoneMap, short namespaceId)
			{
				// Both joins are inner joins. An assignment survives only if its reader id is in
				// acrNamesMap and its time zone id is in timeZoneMap; for example, {4: 9} with no
				// time zone 9 produces nothing.
				var projectedMap = acrTimeZoneMap.Select(atz => new {AcrId = atz.Key, TimeZoneId = atz.Value});

				var finalMap = acrNamesMap.Join(projectedMap, acr => acr.Id, m => m.AcrId,
					(acr, m) => new {acr, m})
					.Join(timeZoneMap, a => a.m.TimeZoneId, tz => tz.Id, (a, tz) =>

						new AcrTimeZoneAssignment(a.acr.Id, a.acr.Name, namespaceId, tz.Id, tz.Name)
					).ToList();
				return finalMap;
			}
		}

	}
}
