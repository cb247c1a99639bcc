/*
 * Maps a controller port driver's status from four positional shorts plus a baud rate passed
 * separately as an int; a rate such as 115200 would not fit in a short.
 */
namespace TelmeVan.APIClient.Status;

using System.Collections.Generic;

public sealed class ControllerPortDriverStatus : StatusBase
{
    public short PortDriverNumber
    {
        get;
        private set;
    }

    public short PhysicalPort
    {
        get;
        private set;
    }

    public short DriverMode
    {
        get;
        private set;
    }

    public int BaudRate
    {
        get;
        private set;
    }

    public short ApproximateThroughput
    {
        get;
        private set;
    }

    internal ControllerPortDriverStatus(short id, short namespaceId, List<short> shortStatusAttributes, int baudRate)
        : base(id, namespaceId)
    {
        this.BaudRate = baudRate;
        // shortStatusAttributes holds driver number, physical port, driver mode and throughput in
        // that order; fewer than four entries throw ArgumentOutOfRangeException.
        this.PortDriverNumber = shortStatusAttributes[0];
        this.PhysicalPort = shortStatusAttributes[1];
        this.DriverMode = shortStatusAttributes[2];
        this.ApproximateThroughput = shortStatusAttributes[3];
    }
}
