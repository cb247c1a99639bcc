/*
 * Registers NetTcpMembershipBinding as a configuration binding collection, read through
 * NetTcpMembershipBindingElement.
 */
using System.ServiceModel.Configuration;
using TelmeVan.Wcf.Bindings;

namespace TelmeVan.Wcf.BindingElements
{
    public class NetTcpMembershipBindingSection
        : StandardBindingCollectionElement<
            NetTcpMembershipBinding,
            NetTcpMembershipBindingElement>
    {
    }
}
