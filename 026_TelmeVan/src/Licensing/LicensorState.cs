using System;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Represents a term or value within the context of
    /// the use of TelmeVan product software
    /// </summary>
    [Serializable]
    public enum LicensorState
    {
        /// <summary>
        /// Error shares the value 0 with Unspecified, so the two cannot be told apart at runtime.
        /// </summary>
        Unspecified = 0,
        Error = Unspecified,
        InstalledNotActivated = 1,
        Demo = 2,
        Production = 3
    }
}
