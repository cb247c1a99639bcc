namespace TelmeVan.Access.Common.Helper
{
    /// <summary>
    /// Helper class for working with Alarm Acknowledgement Instructions.
    /// </summary>
    public abstract class AlarmAckHelper
    {
        /// <summary>
        /// The constructor is protected, so the class can only be created through a derived type.
        /// </summary>
        protected AlarmAckHelper()
        {
        }
    }
}
