/*
 * Adds a reply-type set to the base subscription filter; Matches and AddTo work on hardware-status
 * fields and specs.
 */
using TelmeVan.Access.Common;

namespace TelmeVan.Access.Common.Services
{
    public interface IAccessHardwareStatusFilterSpec : IAccessSubscriptionFilterSpec
    {
        bool HasReplyTypes { get; }
        void AddReplyType(MercurySCPReplyType replyType);
        void AddReplyType(MercurySCPReplyType[] replyTypes);
        void ClearReplyTypes();
        bool Matches(IAccessHardwareStatusFilterFields fields);
        void AddTo(IAccessHardwareStatusFilterSpec spec);
    }
}
