using System;
using System.Text;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Services;
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.Access.Eventing.HardwareStatusing
{
	/// <summary>
	/// Extracts the standard attributes from an access hardware status.
	/// </summary>
	[Serializable]
	public class AccessHardwareStatusFilterFields: AccessFilterFields, IAccessHardwareStatusFilterFields
	{
		/// <summary>
		/// The event being extracted from.
		/// </summary>
        private SCPReply _reply;

		/// <summary>
		/// Initializes an instance of the class.
		/// </summary>
		/// <param name="reply">The reply from hardware being extracted from.</param>
		/// <param name="siteID">The site number for the event.</param>
		/// <param name="channelID">The channel number for the event.</param>
		/// <param name="panelID">The panel number for the event.</param>
		/// <param name="sourceID">The source identifier for the event.</param>
		public AccessHardwareStatusFilterFields(SCPReply reply, short siteID, short channelID, short panelID, short sourceID)
            : base(siteID, channelID, panelID, sourceID, new AccessHardwareStatusEvent(reply))
		{
			// The same reply is also wrapped in a new AccessHardwareStatusEvent passed to the
			// base, so Reply and Event describe one hardware message.
			_reply = reply;
		}

		/// <summary>
		/// The access event being extracted from.
		/// </summary>
		public AccessHardwareStatusEvent Event
		{
			get
			{
				// The cast holds because the constructor always hands the base an
				// AccessHardwareStatusEvent.
				return (AccessHardwareStatusEvent)(base.Event);
			}
		}

		/// <summary>
        /// The SCP reply being extracted from.
		/// </summary>
        public SCPReply Reply
		{
			get
			{
				return _reply;
			}
		}

		///<inheritdoc/>
        public MercurySCPReplyType ReplyType
		{
			get
			{
                // A null reply reports MercSCPReplyUnknown rather than throwing, so matching and
                // descriptions still work.
                if (this.Reply != null)
                    return this.Reply.ReplyType;
                else
                    return MercurySCPReplyType.MercSCPReplyUnknown;
			}
		}

		/// <summary>
		/// Adds a description of "this" for debugging purposes.
		/// </summary>
		/// <param name="sb">The string builder that description parts are added to.</param>
		public override void Description_add(StringBuilder sb)
		{
			base.Description_add(sb);
			// A separator is added only when the base wrote something, so the text never starts
			// with a space.
			if (sb.Length > 0)
			{
				sb.Append(" ");
			}
			sb.Append("ReplyType=");
			sb.Append(this.ReplyType);
		}
	}
}
