/*
 * Carries a compressed hardware status event to event handlers. The event is assigned once in the
 * constructor and has only a private setter.
 */
namespace TelmeVan.Access.Eventing.HardwareStatusing
{
    using System;

    [Serializable]
    public class AccessHardwareStatusEventArgs : EventArgs
    {
        /// <summary>
        /// Gets the access event.
        /// </summary>
        public AccessHardwareStatusCompressedEvent Event { get; private set; }

        public AccessHardwareStatusEventArgs(AccessHardwareStatusCompressedEvent e)
        {
            this.Event = e;
        }
    }
}
