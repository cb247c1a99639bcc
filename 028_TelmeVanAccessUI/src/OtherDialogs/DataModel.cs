/*
 * Holds one snapshot of gateway and edge-device rows as two lists. The nested row classes have
 * plain get/set properties, so the firmware window can copy them field by field into its bound
 * collections.
 */
using System.Collections.Generic;

namespace TelmeVan.AccessUI.OtherDialogs
{
  public class DataModel
  {
    public List<GatewayInfo> Gateways { get; }
    public List<EdgeDeviceInfo> EdgeDevices { get; }

    public DataModel(List<GatewayInfo> gateways, List<EdgeDeviceInfo> edgeDevices)
    {
      Gateways = gateways;
      EdgeDevices = edgeDevices;
    }

    public class GatewayInfo
    {
      public short NodeId { get; set; }
      public string GatewayId { get; set; }
      public string Name { get; set; }
      public string FirmwareVersion { get; set; }
      public string Json { get; set; }
      /// <summary>
      /// Starts true, so a gateway counts as chosen until its checkbox is cleared; the refresh copy
      /// leaves this field alone, which keeps that choice across refreshes.
      /// </summary>
      public bool Selected { get; set; } = true;
      public string AvailableFirmware { get; set; }
      public string Status { get; set; }
      public string Now { get; set; }
    }

    public class EdgeDeviceInfo
    {
      public string EdgeDeviceId { get; set; }
      public string FwVerMain { get; set; }
      public string GatewayId { get; set; }
      public string Name { get; set; }
      public string Json { get; set; }
      public string Model { get; set; }
      public string AvailableFirmware { get; set; }
      public string Status { get; set; }
      public string Now { get; set; }
    }
  }
}
