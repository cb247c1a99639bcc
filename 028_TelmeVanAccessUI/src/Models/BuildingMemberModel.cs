/*
 * Base for rows that can belong to a building, identified only by node id and namespace id.
 * Equality and hashing use that pair, and FilterMemberLists compares member lists through them.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace TelmeVan.AccessUI.Models
{
    [DataContract]
    public abstract class BuildingMemberModel
    {
        protected BuildingMemberModel(bool selected, short nodeId, short namespaceId, string name)
        {
            Selected = selected;
            NodeId = nodeId;
            NamespaceId = namespaceId;
            Name = name;
        }

        [DataMember]
        public bool Selected { get; set; }

        [DataMember]
        public short NodeId { get; set; }

        [DataMember]
        public short NamespaceId { get; set; }

        [DataMember]
        public string Name { get; set; }

        /// <summary>
        /// Returns the distinct members of membersInDb that have no equal in
        /// uncommittedMemberChanges. For example, database A, B, C and changes B, D give removed A,
        /// C; D is in intersection but not in the list, so the result is A, C.
        /// </summary>
        public static IEnumerable<T> FilterMemberLists<T>(List<T> membersInDb, List<T> uncommittedMemberChanges) where T : BuildingMemberModel
        {
            var noLongerChecked = new List<T>();
            var intersection = uncommittedMemberChanges.Except(membersInDb);
            var removedMembers = membersInDb.Except(uncommittedMemberChanges);
            var checkedAndChecked = membersInDb.Intersect(removedMembers);

            noLongerChecked.AddRange(checkedAndChecked);

            foreach (var member in intersection)
            {
                noLongerChecked.Remove(member);
            }

            return noLongerChecked;
        }

        protected bool Equals(BuildingMemberModel other)
        {
            return NodeId == other.NodeId && NamespaceId == other.NamespaceId;
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // Selected and Name play no part, and objects of different runtime types are never
            // equal.
            return obj.GetType() == GetType() && Equals((BuildingMemberModel) obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                // The multiplication by 397 may overflow; unchecked lets it wrap instead of
                // throwing.
                return (NodeId.GetHashCode()*397) ^ NamespaceId.GetHashCode();
            }
        }
    }
}
