using System;
using TelmeVan.Services;

namespace TelmeVan
{
    /// <summary>
    /// Declared in the root TelmeVan namespace, so callers need only that using.
    /// </summary>
    public delegate void VoidServicesUrlTimeSpanDelegate(ServicesUrl url, TimeSpan ts);
}
