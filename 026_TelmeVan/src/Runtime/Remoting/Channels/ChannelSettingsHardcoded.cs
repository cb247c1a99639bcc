/*
 * Supplies fixed remoting channel settings, each formatted as a new string on every read.
 * LoadHardcodedRemotingProperties copies them into a channel property table.
 */
namespace TelmeVan.Runtime.Remoting.Channels {
    [System.ComponentModel.Localizable(false)]
    public class ChannelSettingsHardcoded {
        /// <summary>
        /// 5 * 1000 = 5000 ms.
        /// </summary>
        public string ConnectTimeout_millisec_string {
            get {
                return (5 * 1000).ToString();
            }
        }
        /// <summary>
        /// 2 * 60 * 1000 = 120000 ms, which is two minutes.
        /// </summary>
        public string InvocationTimeout_millisec_string {
            get {
                return (2 * 60 * 1000).ToString();
            }
        }
        public string ClosePersistentConnectionAfterInactivity_millisec_string {
            get {
                // 2 hours + 1 minute
                return ((120 + 1) * 60 * 1000).ToString();
            }
        }
        /// <summary>
        /// 30 * 60 * 1000 = 1800000 ms, which is thirty minutes.
        /// </summary>
        public string PersistentConnectionSendPingAfterInactivity_millisec_string {
            get {
                return (30 * 60 * 1000).ToString();
            }
        }
        public string ReconnectionTries_string {
            get {
                return "250";
            }  
        }

        public string SleepBetweenReconnections_millisec_string { 
            get {
                return (1 * 1000).ToString();
            }
        }
        /// <summary>
        /// (5 * 60 * 1000) * 2 = 600000 ms, which is ten minutes.
        /// </summary>
        public string MaxTimeSpanToReconnect_millisec_string {
            get {
                return ((5 * 60 * 1000)*2).ToString();
            }
        }
        public string Port_string {
            get {
                return 9000.ToString();
            }
        }
    }
}
