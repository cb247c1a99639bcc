/*
 * Signals that alarm acknowledgements changed; it carries no data beyond its low priority and a
 * fixed short description.
 */
using System;
using TelmeVan.Logging;

namespace TelmeVan.Access.Eventing.AlarmAckUpdates
{
  [Serializable]
  public class AccessAlarmAckUpdateEvent : AccessEvent
  {
    public AccessAlarmAckUpdateEvent() : base(Priority.Low)
    {
    }
    public override String GetShortDescription()
    {
      return String.Format("Alarm Ack Update");
    }
  }
}
