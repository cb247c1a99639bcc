/*
 * Adds the SCP reply type to the common filterable event fields.
 */
using TelmeVan.Access.Common;

namespace TelmeVan.Access.Common.Services
{
    public interface IAccessHardwareStatusFilterFields : IAccessFilterFields
    {
        MercurySCPReplyType ReplyType { get; }
    }
}
