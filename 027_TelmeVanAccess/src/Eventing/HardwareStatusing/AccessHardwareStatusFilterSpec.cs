using System;
using System.Collections.Generic;
using System.Text;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Services;

namespace TelmeVan.Access.Eventing.HardwareStatusing
{
	/// <summary>
	/// Filters access hardware status based on specified criteria.
	/// </summary>
	[Serializable]
	public class AccessHardwareStatusFilterSpec: AccessSubscriptionFilterSpecBase
	{
		/// <summary>
		/// The list of reply types to filter by.
		/// </summary>
        private List<MercurySCPReplyType> _replyTypes;

		/// <summary>
		/// Initializes an instance of the class.
		/// </summary>
		public AccessHardwareStatusFilterSpec()
		{
            this._replyTypes = null;
		}

		/// <summary>
		/// Whether there are any reply types specified.
		/// </summary>
        public bool HasReplyTypes
		{
			get
			{
                return !GetIsEmpty(this._replyTypes);
			}
		}

		/// <summary>
		/// The reply types.
		/// Returns null if there are no reply types specified.
		/// </summary>
        public MercurySCPReplyType[] ReplyTypes
		{
			get
			{
				if (this._replyTypes != null)
				{
                    // A copy is returned so callers cannot change this spec's list.
                    return this._replyTypes.ToArray();
				}
				else
				{
					// Null, not an empty array, signals that no reply types were added;
					// AddReplyType(array) accepts this null.
					return null;
				}
			}
		}

		/// <summary>
		/// Adds a reply type.
		/// </summary>
		/// <param name="replyType"></param>
        public void AddReplyType(MercurySCPReplyType replyType)
		{
            AddItem(ref this._replyTypes, replyType);
		}

		/// <summary>
		/// Adds reply types.
		/// </summary>
		/// <param name="replyTypes"></param>
        public void AddReplyType(MercurySCPReplyType[] replyTypes)
		{
			if (replyTypes != null)
			{
				foreach (var replyType in replyTypes)
				{
					AddReplyType(replyType);
				}
			}
		}

		/// <summary>
		/// Adds a description of "this" for debugging purposes.
		/// </summary>
		/// <param name="sb">The string builder that description parts are added to.</param>
		public override void Description_add(StringBuilder sb)
		{
            // standard attributes
            base.Description_add(sb);
			if (sb.Length > 0)
			{
				sb.Append(" ");
			}
			// reply types
            Append(this._replyTypes, "ReplyTypes", sb);
		}


		/// <summary>
		/// Returns whether the filter fields match this specification.
		/// </summary>
		/// <param name="fields">The filter fields.</param>
		/// <returns>True if the filter fields match this specification, false otherwise.</returns>
		public bool Matches(IAccessHardwareStatusFilterFields fields)
		{
			// null fields cannot match
			if (fields == null)
            {
				return false;
            }

			// standard attributes must match
			if (!base.Matches(fields))
            {
				return false;
            }

			// reply types must match
            if (!AccessSubscriptionFilterSpecBase.Matches(this._replyTypes, fields.ReplyType))
            {
				return false;
            }

			return true;
		}

		/// <summary>
		/// Adds this specification to another.
		/// </summary>
		/// <param name="spec">The hardware status specification.</param>
		public void AddTo(IAccessHardwareStatusFilterSpec spec)
		{
			base.AddTo(spec);

			// No reply types means "any reply type", so the merged spec must also accept any;
			// clearing it widens rather than narrows.
			if (!this.HasReplyTypes)
			{
                spec.ClearReplyTypes();
			}
			else if (spec.HasReplyTypes)
			{
                spec.AddReplyType(this.ReplyTypes);
			}
		}

		/// <summary>
		/// Removes all reply types.
		/// </summary>
        public void ClearReplyTypes()
		{
            this._replyTypes = null;
		}

		/// <summary>
		/// Clears all settings.
		/// </summary>
		public override void Clear()
		{
			base.Clear();
			ClearReplyTypes();
		}

		/// <summary>
		/// Clones the filter spec.
		/// </summary>
		/// <returns>A copy of the object that is not the same reference.</returns>
		public AccessHardwareStatusFilterSpec Clone()
		{
			var	clone = new AccessHardwareStatusFilterSpec();
			Clone_add(clone);
			// Passing null from ReplyTypes adds nothing, leaving the clone unrestricted like the
			// original.
			clone.AddReplyType(this.ReplyTypes);

			return clone;
		}
	}
}
