/*
 * Wraps a Premisys.SCP. ReadProperties copies its addressing, retry, polling, alternate port, MSP,
 * site, card database, transaction limit and redundant channel settings one to one into read-only
 * properties, spelling out the SCP and Alt prefixes in the new names.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Controller : ApiBaseObject
    {
        #region Constructor

        /// <summary>
        /// A null scp skips ReadProperties, which leaves every property at its default and Id at
        /// -1.
        /// </summary>
        public Controller(Premisys.SCP scp) : base(scp) { }
        #endregion

        protected override void ReadProperties()
        {
            // The constructor's parameter type means _accessUiItem is always an SCP here, so this
            // cast matches what the base stored.
            Premisys.SCP scp = (Premisys.SCP)this._accessUiItem;
            this.PhysicalAddress = scp.PhysicalAddress;
            this.RetryCount = scp.RetryCount;
            this.CommString = scp.CommString;
            this.OfflineTime = scp.OfflineTime;
            this.AlternatePortNumber = scp.AltPortNumber;
            this.AlternatePortEnable = scp.AltPortEnable;
            this.AlternatePortRetryCount = scp.AltPortRetryCount;
            this.AlternatePortPollDelay = scp.AltPortPollDelay;
            this.AlternatePortCommString = scp.AltPortCommString;
            // SCPType_ID is read with .Value, so an SCP without a type makes Nullable<T>.Value
            // throw InvalidOperationException. A present value is cast to ControllerType with no
            // check that it is defined.
            this.ControllerType = (API.Enums.ControllerType)scp.SCPType_ID.Value;
            this.ChannelId = scp.Channel_ID;
            this.MspReplyTimeout = scp.MSPReplyTimeout;
            // MSPReplyTimeout and MSPBaudRate are copied unchanged, under the names
            // MspReplyTimeout and MspBaudRate.
            this.MspBaudRate = scp.MSPBaudRate;
            this.SiteId = scp.SITE_ID;
            this.CardDatabaseId = scp.CardDataBase_ID;
            // TransactionLimit is stored in the property spelled TransacationLimit. DataMember
            // takes the property name by default, so that spelling is also the serialized member
            // name.
            this.TransacationLimit = scp.TransactionLimit;
            this.RedundantChannelId = scp.RedundantChannel_ID;
        }

        #region Properties
        //phyaddr
        [DataMember]
        public short? PhysicalAddress { get; private set; }
        //retrycnt
        [DataMember]
        public short? RetryCount { get; private set; }
        //commstring
        [DataMember]
        public string CommString { get; private set; }
        //offlinetime
        [DataMember]
        public int? OfflineTime { get; private set; }
        //altportnum
        [DataMember]
        public short? AlternatePortNumber { get; private set; }
        /// <summary>
        /// AlternatePortEnable is kept as short? and not converted to bool, so callers see the
        /// stored number.
        /// </summary>
        [DataMember]
        public short? AlternatePortEnable { get; private set; }
        //altretrycnt
        [DataMember]
        public short? AlternatePortRetryCount { get; private set; }
        //altpolldelay
        [DataMember]
        public int? AlternatePortPollDelay { get; private set; }
        //altcommstr
        [DataMember]
        public string AlternatePortCommString { get; private set; }
        //scptype_id
        [DataMember]
        public API.Enums.ControllerType ControllerType { get; private set; }
        //channel_id
        [DataMember]
        public short ChannelId { get; private set; }
        //mspreplytimeout
        [DataMember]
        public short? MspReplyTimeout { get; private set; }
        //mspbaud
        [DataMember]
        public int? MspBaudRate { get; private set; }
        //site_id
        [DataMember]
        public short? SiteId { get; private set; }
        //carddatabase_id
        [DataMember]
        public short? CardDatabaseId { get; private set; }
        //transactionlimit
        [DataMember]
        public int? TransacationLimit { get; private set; }
        //redundantchannel_id
        [DataMember]
        public short? RedundantChannelId { get; private set; }
        #endregion
    }
}
