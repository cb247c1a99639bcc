/*
 * Data contracts for lock transaction records and for the JSON document sent to a lock.
 * NdeLockDatabaseJson wraps an NdeDbModel and an NdeLockConfigurationModel, plus two time values
 * kept as strings. The NdeDbModel holds user-record changes, schedules, holidays and auto-unlock
 * entries. The user record splits changes into separate delete, update and add lists next to an
 * integer deleteAll value. The configuration model has three public boolean switches that its
 * ShouldSerialize methods read to decide whether optional groups of keys are written. Callers must
 * set these switches before serializing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.NdeLock
{
    #region NdeLock Transaction

    /// <summary>
    /// DataMember without a Name keeps the property names as the serialized keys. TransCode,
    /// TransType and UserId are nullable, while MessageSysId and TransTime always carry a value,
    /// defaulting to 0 and DateTime.MinValue.
    /// </summary>
    [DataContract]
    public class NdeLockTransactionModel
    {
        [DataMember]
        public Int64 MessageSysId { get; set; }

        [DataMember]
        public string LockId { get; set; }

        [DataMember]
        public int? TransCode { get; set; }

        [DataMember]
        public int? TransType { get; set; }

        [DataMember]
        public string TransDescription { get; set; }

        [DataMember]
        public DateTime TransTime{ get; set; }

        [DataMember]
         public Int64? UserId { get; set; }
    }

    #endregion

    #region NdeLockDatabaseJson Pointer

    /// <summary>
    /// Top-level document for a lock. It puts the db changes and config under fixed keys, and keeps
    /// dbDwnLdTm and nxtDbVerTS as raw strings.
    /// </summary>
    [DataContract]
    public class NdeLockDatabaseJson
    {

        [DataMember(Name = "db", Order = 1)]
        public NdeDbModel Db { get; set; }

        [DataMember(Name = "config", Order = 2)]
        public NdeLockConfigurationModel Config { get; set; }

        [DataMember(Name = "dbDwnLdTm", Order = 3)]
        public string DbDwnLdTm { get; set; }

        [DataMember(Name = "nxtDbVerTS", Order=4)]
        public string NxtDbVerTs { get; set; }

    }
    #endregion

    #region NdeDb Model (swk)

    [DataContract]
    public class NdeDbModel
    {
        [DataMember(Name="usrRcrd", Order=1)]
        public NdeUserRecordModel UsrRcrd { get; set; }
        [DataMember(Name = "schedules", Order = 2)]
        public IEnumerable<NdeScheduleLock> Schedules { get; set; }
        [DataMember(Name = "holidays", Order = 3)]
        public IEnumerable<NdeHolidayLock> Holidays { get; set; }
        [DataMember(Name = "autoUnlock", Order = 4)]
        public IEnumerable<NdeAutoUnlockLock> AutoUnlock { get; set; }
    }

    [DataContract]
    public class NdeUserRecordModel
    {

        /// <summary>
        /// All three lists start empty, so a caller can fill only the kinds of change it needs and
        /// the others are written as empty arrays rather than nulls.
        /// </summary>
        public NdeUserRecordModel()
        {
            Add = new List<NdeCredentialLock>();
            Update = new List<NdeCredentialLock>();
            Delete = new List<NdeDeletedCredentialModel>();
        }

        /// <summary>
        /// Its Order of 1 writes this integer before the delete, update and add lists.
        /// </summary>
        [DataMember(Name = "deleteAll", Order = 1)]
        public int DeleteAll { get; set; }
        [DataMember(Name = "delete", Order = 2)]
        public IEnumerable<NdeDeletedCredentialModel> Delete { get; set; }
        [DataMember(Name = "update", Order = 3)]
        public IEnumerable<NdeCredentialLock> Update { get; set; }
        [DataMember(Name = "add", Order = 4)]
        public IEnumerable<NdeCredentialLock> Add { get; set; }
    }

    [DataContract]
    public class NdeCredentialLock
    {
        [DataMember(Name = "usrID", Order = 1)]
        public string UsrId { get; set; }
        [DataMember(Name = "adaEn", Order = 2)]
        public int AdaEn { get; set; }
        [DataMember(Name = "actDtTm", Order = 3)]
        public string ActDtTm { get; set; }
        [DataMember(Name = "expDtTm", Order = 4)]
        public string ExpDtTm { get; set; }
        [DataMember(Name = "fnctn", Order = 5)]
        public string Fnctn { get; set; }
        /// <summary>
        /// Nothing here initializes crSch, so an unset value serializes as null rather than as an
        /// empty array.
        /// </summary>
        [DataMember(Name = "crSch", Order = 6)]
        public int[] CrSch { get; set; }
        [DataMember(Name = "primeCr", Order = 7)]
        public string PrimeCr { get; set; }
        [DataMember(Name = "prCrTyp", Order = 8)]
        public string PrCrTyp { get; set; }
        [DataMember(Name = "scndCr", Order = 9)]
        public string ScndCr { get; set; }
        [DataMember(Name = "scndCrTyp", Order = 10)]
        public string ScndCrTyp { get; set; }
    }

    /// <summary>
    /// A deletion carries only the primeCr and prCrTyp keys, the same pair NdeCredentialLock uses
    /// for its primary credential.
    /// </summary>
    [DataContract]
    public class NdeDeletedCredentialModel
    {
        [DataMember(Name = "primeCr", Order = 1)]
        public string PrimeCr { get; set; }
        [DataMember(Name = "prCrTyp", Order = 2)]
        public string PrCrTyp { get; set; }
    }

    [DataContract]
    public class NdeScheduleLock
    {
        [DataMember(Name = "days", Order = 1)]
        public string[] Days { get; set; }
        [DataMember(Name = "strtHr", Order = 2)]
        public int StrtHr { get; set; }
        [DataMember(Name = "strtMn", Order = 3)]
        public int StrtMn { get; set; }
        [DataMember(Name = "lngth", Order = 4)]
        public int Lngth { get; set; }

        /// <summary>
        /// Renders the day list in brackets, then the start time and length. For example, Days [x,
        /// y], StrtHr 8, StrtMn 30 and Lngth 90 give " [ x y ] StrtHr: 8 StrtMn: 30 Length(Mins):
        /// 90". Days must be non-null, because the foreach throws NullReferenceException on a null
        /// array.
        /// </summary>
        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.Append(" [");
            foreach (var day in Days)
            {
                sb.Append(" " + day);
            }
            sb.Append(" ]");
            sb.Append(" StrtHr: " + StrtHr);
            sb.Append(" StrtMn: " + StrtMn);
            sb.Append(" Length(Mins): " + Lngth);
            return sb.ToString();
        }
    }

    [DataContract]
    public class NdeHolidayLock
    {
        /// <summary>
        /// No member here sets Order, so DataContractSerializer writes these keys alphabetically:
        /// action, endDtTm, strtDtTm.
        /// </summary>
        [DataMember(Name = "strtDtTm")]
        public string StrtDtTm { get; set; }

        [DataMember(Name = "endDtTm")]
        public string EndDtTm { get; set; }

        [DataMember(Name = "action")]
        public string Action { get; set; }

        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.Append(" StrtDtTm:" + StrtDtTm);
            sb.Append(" EndDtTm:" + EndDtTm);
            sb.Append(" Action" + Action);
            return sb.ToString();
        }
    }


    #endregion

    #region Lock Configuration

    [DataContract]
    public class NdeLockConfigurationModel
    {
        /// <summary>
        /// Public fields without DataMember are not written under the DataContract opt-in rules.
        /// The three Include switches only steer which optional keys the ShouldSerialize methods
        /// let through.
        /// </summary>
        public bool IncludeIpbFields;

        [DataMember(Name = "rtcTime", Order=1)]
        public string RtcTime { get; set; }
        /// <summary>
        /// These values are bytes, so each is limited to 0 to 255, while EdgeDeviceParameters holds
        /// the same relock, doorProp, ada, firstManIn and dstEnable keys as int.
        /// </summary>
        [DataMember(Name = "relock", Order=2)]
        public byte Relock { get; set; }
        [DataMember(Name = "doorProp", Order = 3)]
        public byte DoorProp { get; set; }
        [DataMember(Name = "ada", Order = 4)]
        public byte Ada { get; set; }
        [DataMember(Name = "firstManIn", Order = 5)]
        public byte FirstManIn { get; set; }
        [DataMember(Name = "dneEn", Order = 6)]
        public byte DogOnNextExit { get; set; }
        [DataMember(Name="dstEnable", Order=7)]
        public byte DstEnable { get; set; }
        [DataMember(Name = "dstStart", Order = 8)]
        public string DstStart { get; set; }
        [DataMember(Name = "dstEnd", Order = 9)]
        public string DstEnd { get; set; }
        [DataMember(Name = "battFail", Order = 10)]
        public string BattFail { get; set; }
        [DataMember(Name = "bprEn", Order = 11)]
        public string BprEn { get; set; }
        [DataMember(Name = "rdrSense", Order = 12)]
        public string RdrSense { get; set; }

        /// <summary>
        /// type, blinkIntLed and rapidBlink have no Order, and DataContractSerializer places
        /// members without Order before all ordered ones. The ShouldSerialize methods follow a
        /// naming convention that some JSON serializers check before writing the matching property.
        /// DataContractSerializer does not consult them.
        /// </summary>
        [DataMember(Name = "type")]
        public string Type { get; set; }
        public bool ShouldSerializeType() { return (IncludeIpbFields); }

        [DataMember(Name = "blinkIntLed")]
        public string BlinkIntLed { get; set; }
        public bool ShouldSerializeBlinkIntLed() { return (IncludeIpbFields); }

        [DataMember(Name = "rapidBlink")]
        public string RapidBlink { get; set; }
        public bool ShouldSerializeRapidBlink() { return (IncludeIpbFields); }

        /// <summary>
        /// Defaults to true, so the reader radio keys are written unless a caller clears it, while
        /// IncludeIpbFields and IncludeFirmwareConfig start false. DataContractSerializer skips
        /// field initializers when it deserializes, so a deserialized instance has this flag false.
        /// </summary>
        public bool IncludeReaderRadioConfig = true;
        [DataMember(Name = "proxConfHID", Order = 13)]
        public string ProxConfHid { get; set; }
        public bool ShouldSerializeProxConfHid() { return (IncludeReaderRadioConfig); }
        [DataMember(Name = "proxConfGE4001", Order = 14)]
        public string ProxConfGe4001 { get; set; }
        public bool ShouldSerializeProxConfGe4001() { return (IncludeReaderRadioConfig); }
        [DataMember(Name = "proxConfGE4002", Order = 15)]
        public string ProxConfGe4002 { get; set; }
        public bool ShouldSerializeProxConfGe4002() { return (IncludeReaderRadioConfig); }
        [DataMember(Name = "proxConfAWID", Order = 16)]
        public string ProxConfAwid { get; set; }
        public bool ShouldSerializeProxConfAwid() { return (IncludeReaderRadioConfig); }
        [DataMember(Name = "proxConfGECASI", Order = 17)]
        public string ProxConfGecasi { get; set; }
        public bool ShouldSerializeProxConfGecasi() { return (IncludeReaderRadioConfig); }
        [DataMember(Name = "uid14443", Order = 18)]
        public string Uid14443 { get; set; }
        public bool ShouldSerializeUid14443() { return (IncludeReaderRadioConfig); }
        /// <summary>
        /// mi14443 and mip14443 share Order 19. Members with equal Order are written
        /// alphabetically, giving mi14443 then mip14443, and both are gated by
        /// IncludeReaderRadioConfig.
        /// </summary>
        [DataMember(Name = "mi14443", Order = 19)]
        public string Mi14443 { get; set; }

        [DataMember(Name = "mip14443", Order = 19)]
        public string Mip14443 { get; set; }
        public bool ShouldSerializeMip14443() { return (IncludeReaderRadioConfig); }

        public bool ShouldSerializeMi14443() { return (IncludeReaderRadioConfig); }
        [DataMember(Name = "noc14443", Order = 20)]
        public string Noc14443 { get; set; }
        public bool ShouldSerializeNoc14443() { return (IncludeReaderRadioConfig); }
        [DataMember(Name = "uid15693", Order = 21)]
        public string Uid15693 { get; set; }
        public bool ShouldSerializeUid15693() { return (IncludeReaderRadioConfig); }
        [DataMember(Name = "iClsUID40b", Order = 22)]
        public string IclsUid40B { get; set; }
        public bool ShouldSerializeIclsUid40B() { return (IncludeReaderRadioConfig); }

        [DataMember(Name = "wifiAlertEn", Order = 23)]
        public string WifiAlertEn { get; set; }

        [DataMember(Name = "wifiAlertSel", Order = 24)]
        public IEnumerable<string> WifiAlertSel { get; set; }

        /// <summary>
        /// Writes wifiAlertSel only when WifiAlertEn is "S" in either case, whatever the list
        /// holds. "S" or "s" includes the list, and null or any other value drops it. wifiAlertEn
        /// itself has no gate and is always written.
        /// </summary>
        public bool ShouldSerializeWifiAlertSel()
        {
            return string.Equals(this.WifiAlertEn, "S", StringComparison.OrdinalIgnoreCase);
        }

        [DataMember(Name = "invCrdAudEn", Order = 25)]
        public string InvCrdAudEn { get; set; }

        /// <summary>
        /// The three firmware keys are gated together by IncludeFirmwareConfig, declared below. A
        /// new instance leaves it false, so these keys are omitted until a caller sets it.
        /// </summary>
        [DataMember(Name = "fwurl", Order = 26)]
        public string FirmwareUrl { get; set; }
        public bool ShouldSerializeFirmwareUrl() { return (IncludeFirmwareConfig); }

        [DataMember(Name = "fwDwnldTm", Order = 27)]
        public string FirmwareDownloadTime { get; set; }
        public bool ShouldSerializeFirmwareDownloadTime() { return (IncludeFirmwareConfig); }

        [DataMember(Name = "fwImplTm", Order = 28)]
        public string FirmwareImplementTime { get; set; }
        public bool ShouldSerializeFirmwareImplementTime() { return (IncludeFirmwareConfig); }

        // Include FirmwareConfig Members: URL, DwnldTm, ImplTm
        public bool IncludeFirmwareConfig;
    }
    #endregion

}
