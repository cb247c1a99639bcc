using System.ServiceModel.Channels;
using System.Xml;

namespace TelmeVan.Wcf.Bindings {
    /// <summary>
    /// This client side class needs to be in the app or web.config files to be consumed  by our services
    /// as opposed to the native TCP, there is authentications and security included which is required by
    /// membership.
    /// </summary>
    public class NetTcpMembershipBinding : Binding {
        /// <summary>
        /// The same element instances are reused on every CreateBindingElements call. Quota changes
        /// made there persist on them.
        /// </summary>
        TransportSecurityBindingElement  _securityBindingElement = SecurityBindingElement.CreateUserNameOverTransportBindingElement();
        WindowsStreamSecurityBindingElement _windowsStreamBindingElement = new WindowsStreamSecurityBindingElement();
        TcpTransportBindingElement _tcpTransportBindingElement = new TcpTransportBindingElement();
        TextMessageEncodingBindingElement _textMessageEncodingBindingElement = new TextMessageEncodingBindingElement();

        [System.ComponentModel.Localizable(false)]
        public override string Scheme {
            get {
                return "net.tcp";
            }
        }

        /// <summary>
        /// WCF expects this order: security, then stream security, then encoding, with transport
        /// last. Reordering makes channel construction fail.
        /// </summary>
        public override BindingElementCollection CreateBindingElements() {
            BindingElementCollection bindingElements = new BindingElementCollection();
            bindingElements.Add(_securityBindingElement);
            bindingElements.Add(_windowsStreamBindingElement);
            bindingElements.Add(_textMessageEncodingBindingElement);
            bindingElements.Add(_tcpTransportBindingElement);

            // The quotas are set after the element has been added. This still applies, because the
            // collection holds this same instance.
            XmlDictionaryReaderQuotas ReaderQuotas = _textMessageEncodingBindingElement.ReaderQuotas;
            // 2097152 bytes is 2 × 1024 × 1024, which is 2 MB.
            ReaderQuotas.MaxStringContentLength = 2097152;  //2MB - same values as on server web.config to avoid quota exceeded errors
            ReaderQuotas.MaxArrayLength = 2097152;
            ReaderQuotas.MaxBytesPerRead = 2097152;


            // This is a long, matching the 2 MB quotas above. Larger replies fail on receipt.
            _tcpTransportBindingElement.MaxReceivedMessageSize = 2097152L;

            return bindingElements;
        }

    }

}
