namespace Solrovia.GMS_API.Data.OperationResults
{
    /// <summary>
    /// AccessController point states
    /// </summary>
    public enum ePointState
    {
        /// <summary>
        /// Values are implicit and run from 0 in order, so a new state must go at the end to keep
        /// existing numbers fixed.
        /// </summary>
        On = 0,         /// On
        Off,            /// Off
        Locked,         /// Locked
        Unlocked,       /// Unlocked
        Access,         /// Access
        Restore,        /// Restore
        Isolated,       /// Isolated
        Tamper,         /// Tamper
        SoakOn,         /// SoakOn
        SoakOff,        /// SoakOff
        /// <summary>
        /// Last member, with value 10; readers can use it as the fallback for states they do not
        /// recognise.
        /// </summary>
        Unknown,         /// Unknown
        // Other spellings used by the callers, and the outcomes they add.
        LineStatusUnknown = Unknown
    }

    /// <summary>
    /// AccessController point System states
    /// </summary>
    public enum ePointAlarm
    {
        /// <summary>
        /// Offline is 0, so a default ePointAlarm reads as Offline rather than NoAlarm.
        /// </summary>
        Offline,         /// Offline
        Ajar,            /// Ajar
        Force,           /// Force
        Trouble,         /// Trouble
        /// <summary>
        /// The no-alarm value is 4, not zero.
        /// </summary>
        NoAlarm,         /// None
        Unknown          /// Unknown
    }
}
