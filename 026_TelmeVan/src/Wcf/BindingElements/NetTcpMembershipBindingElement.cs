/*
 * Configuration element that maps a named binding entry in WCF configuration to
 * NetTcpMembershipBinding. It adds no configuration properties of its own. Applying configuration
 * only checks that the target binding is exactly NetTcpMembershipBinding.
 */
using System;
using System.ComponentModel;
using System.Configuration;
using System.ServiceModel.Channels;
using System.ServiceModel.Configuration;
using TelmeVan.Wcf.Bindings;

namespace TelmeVan.Wcf.BindingElements
{
    public class NetTcpMembershipBindingElement : StandardBindingElement
    {
        protected override Type BindingElementType
        {
            get { return typeof(NetTcpMembershipBinding); }
        }

        protected override ConfigurationPropertyCollection Properties
        {
            get
            {
                // The base collection is returned unchanged, so only the standard binding
                // attributes are recognized in configuration.
                var coll = base.Properties;
                return coll;
            }
        }

        public NetTcpMembershipBindingElement()
            : this(null)
        {
        }

        public NetTcpMembershipBindingElement(
            string configurationName)
            : base(configurationName)
        {
        }

        protected override void InitializeFrom(Binding binding)
        {
            base.InitializeFrom(binding);
        }

        [Localizable(false)]
        protected override void OnApplyConfiguration(Binding binding)
        {
            if (binding == null)
                throw new ArgumentNullException("binding");

            // An exact type comparison, so a subclass of NetTcpMembershipBinding is also rejected.
            // No settings are copied onto the binding after the check.
            if (binding.GetType() != typeof(NetTcpMembershipBinding))
            {
                throw new ArgumentException("Invalid binding type – expected NetTcpMembershipBinding");
            }
        }
    }
}
