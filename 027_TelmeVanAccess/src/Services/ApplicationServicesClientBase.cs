using System;
using TelmeVan.Services;

namespace TelmeVan.Services
{
    /// <summary>
    /// Base of the access layer's remote-service clients (access system manager, panel, transaction
    /// handling and access event services): a services client whose remote object also answers
    /// IIDApplicationServices.
    /// </summary>
    [Serializable]
    public abstract class ApplicationServicesClientBase : ServicesClientBase
    {
        protected ApplicationServicesClientBase(ServicesUrl url)
            : base(url)
        {
        }
    }
}

namespace TelmeVan.SecurityServices
{
    /// <summary>The remote side of an application's services: the connection test of every services object.</summary>
    public interface IIDApplicationServices : IIDServices
    {
    }
}

namespace TelmeVan.Runtime.Remoting.Channels
{
    /// <summary>The remoting channel prefixes of the panel services' URLs.</summary>
    public enum ChannelType
    {
        atcp,
        gtcp
    }
}
