/*
 * Wraps a Premisys.Channel. Port, baud rate, reply timeout, retry interval, modem, RTS mode,
 * communication type, site, computer name and redundancy are copied into read-only properties
 * during the base constructor.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Channel : ApiBaseObject
    {
        #region Constructor
        public Channel(Premisys.Channel channel) : base(channel) { }
        #endregion

        protected override void ReadProperties()
        {
            Premisys.Channel channel = (Premisys.Channel)this._accessUiItem;
            this.PortNumber = channel.PortNumber;
            this.BaudRate = channel.BaudRate_ID;
            // ControllerReplyTimeout and TcpRetryConnectInterval take SCPReplyTimeout and
            // TCPRetryConnectInterval under new names, in the source's own units.
            this.ControllerReplyTimeout = channel.SCPReplyTimeout;
            this.TcpRetryConnectInterval = channel.TCPRetryConnectInterval;
            this.ModemName = channel.ModemName;
            // A missing RTSMode_ID maps to RTSMode.Unknown. A present value is cast with no check
            // that it names a defined member.
            this.RtsMode = channel.RTSMode_ID.HasValue ? (API.Enums.RTSMode)channel.RTSMode_ID.Value : API.Enums.RTSMode.Unknown;
            // CommType_ID is cast directly to CommType, also with no check that the number is
            // defined.
            this.CommType = (API.Enums.CommType)channel.CommType_ID;
            this.SiteId = channel.SITE_ID;
            this.ComputerName = channel.ComputerName;
            this.Redundant = channel.IsRedundant;
        }

        #region Properties

        [DataMember]
        public int PortNumber { get; private set; }
        [DataMember]
        public int? BaudRate { get; private set; }
        [DataMember]
        public int ControllerReplyTimeout { get; private set; }
        [DataMember]
        public int TcpRetryConnectInterval { get; private set; }
        [DataMember]
        public string ModemName { get; private set; }
        [DataMember]
        public API.Enums.RTSMode RtsMode { get; private set; }
        [DataMember]
        public API.Enums.CommType CommType { get; private set; }
        [DataMember]
        public short SiteId { get; private set; }
        [DataMember]
        public string ComputerName { get; private set; }
        [DataMember]
        public bool Redundant { get; private set; }
        #endregion
    }
}
