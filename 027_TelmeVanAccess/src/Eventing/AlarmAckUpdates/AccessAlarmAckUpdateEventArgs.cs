/*
 * Event arguments that hand an AccessAlarmAckUpdateEvent to handlers unchanged, read back through
 * the Event property.
 */
using System;

namespace TelmeVan.Access.Eventing.AlarmAckUpdates
{
  public class AccessAlarmAckUpdateEventArgs : EventArgs
  {
    private AccessAlarmAckUpdateEvent _event;

    public AccessAlarmAckUpdateEvent Event
    {
      get { return _event; }
    }


    public AccessAlarmAckUpdateEventArgs(AccessAlarmAckUpdateEvent e)
    {
      _event = e;
    }
  }
}
