/*
 * Hardware status callbacks: one gets sender, args and the status event; the other gets a raw SCP
 * reply.
 */
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.Access.Eventing.HardwareStatusing
{
    public delegate void AccessHardwareStatusEventHandler(object sender, AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent);
    public delegate void AccessHardwareStatusHandler(SCPReply reply);
}
