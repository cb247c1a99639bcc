namespace TelmeVan.APIClient
{
  using TelmeVan.APIClient.AlarmAckAPI;

  /// <summary>
  /// AlarmAck Callback interface
  /// </summary>
  public class AlarmAckCallback : IAlarmAckAPICallback
  {
    /// <summary>
    /// Occurs when [alarm ack triggered].
    /// </summary>
    public event AlarmAckEventHandler AlarmAckEvent;

    /// <summary>
    /// OnAlarmAckEvent.
    /// </summary>
    /// <param name="e">The <see cref="AlarmAckEventArgs"/> affected by the event.</param>
    public void OnAlarmAckEvent(AlarmAckEventArgs e)
    {
      // Trigger the AlarmAck event
      this.AlarmAckEvent(e);
    }
  }
}
