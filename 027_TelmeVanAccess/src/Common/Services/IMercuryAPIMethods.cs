using System;
using TelmeVan.Access.Common.Entities;

using SCPReply = TelmeVan.Access.Common.ReplyClasses.SCPReply;
using System.Collections;
using System.Data;
namespace TelmeVan.Access.Common.Services
{
    /// <summary>
    /// Summary description for IMercuryAPIMethods.
    /// </summary>
    public interface IMercuryAPIMethods
    {
        /// <summary>
        /// Read-only from callers; the contents of the table can still be changed through the
        /// returned reference.
        /// </summary>
        Hashtable ChannelInfo { get;  }

        Hashtable PanelInfo { get; }

        /// <summary>
        /// Settable, so callers can replace the whole command store;
        /// ReloadPersistedDataStoreFromDisc also refreshes it from disk.
        /// </summary>
        DataSet CommandDataStore { get; set; }

        /// <summary>
        /// Configuration Command which is used to add/modify/delete.
        /// </summary>
        /// <param name="mercCmd">MercuryCmd</param>
        /// <returns>APICmdResponse</returns>
        APICmdResponse CfgCmnd(Access.Common.MercuryCmd mercCmd);

        /// <summary>
        /// Send configuration command to LAN interface.
        /// </summary>
        /// <param name="enumCmdType">MercuryCfgCmnd</param>
        /// <param name="objStructureToSend">object</param>
        /// <returns>bool</returns>
        /// <exception cref="ArgumentNullException">If the given argument is null</exception>
        bool CfgCmnd(Access.Common.MercuryCfgCmnd enumCmdType, object objStructureToSend);

        /// <summary>
        /// Set the current debug level for the LAN.
        /// </summary>
        /// <param name="enumDebugLevel">APIDebugLevel</param>
        /// <returns>bool</returns>
        bool DebugSet(APIDebugLevel enumDebugLevel);

        /// <summary>
        /// Set the debug file name and debug level.
        /// </summary>
        /// <param name="enumDebugLevel">APIDebugLevel</param>
        /// <param name="strDebugFilename">string</param>
        /// <returns>bool</returns>
        bool DebugSetFile(APIDebugLevel enumDebugLevel, string strDebugFilename);

        /// <summary>
        /// Print debug messages.
        /// </summary>
        /// <param name="enumDebugType">APIDebugType</param>
        /// <param name="strDebugMessage">string</param>
        /// <returns>bool</returns>
        bool Debug(APIDebugType enumDebugType, string strDebugMessage);

        /// <summary>
        /// Retrieve error code for the last command posted.
        /// </summary>
        /// <returns>int</returns>
        int GetPostError();

        /// <summary>
        /// Retrieve the tag number of the last command posted to a specified panel.
        /// </summary>
        /// <param name="nSCPNumber">short</param>
        /// <returns>ulong</returns>
        ulong GetTagLastPosted(short nSCPNumber);

        /// <summary>
        /// Retrieve the last tag number returned by the LAN for a given SCP.
        /// </summary>
        /// <param name="nSCPNumber">short</param>
        /// <returns>uint</returns>
        uint GetTagLastSent(short nSCPNumber);

        /// <summary>
        /// Retrieve a message from the associated channel.
        /// </summary>
        /// <param name="nChannelID">short</param>
        /// <param name="replyStructure">SCPReply</param>
        /// <returns>bool</returns>
        bool GetMessage(short nChannelID, ref SCPReply replyStructure);

        /// <summary>
        /// Retrieve a message from the associated panel.
        /// </summary>
        /// <param name="nSCPNumber">short</param>
        /// <param name="replyStructure">SCPReply</param>
        /// <returns>bool</returns>
        bool GetScpMessage(short nSCPNumber, ref SCPReply replyStructure);

        /// <summary>
        /// Check the event queue of a specific panel to see if it is attached.
        /// </summary>
        /// <param name="nSCPNumber">short</param>
        /// <returns>AttachStatus</returns>
        AttachStatus CheckAttached(short nSCPNumber);

        /// <summary>
        /// Check the event queue of a specific panel to see if it's online.
        /// </summary>
        /// <param name="nSCPNumber">short</param>
        /// <returns>OnlineStatus</returns>
        OnlineStatus CheckOnline(short nSCPNumber);

        /// <summary>
        /// Convert a GMT time and to a local time.
        /// </summary>
        /// <param name="nSCPNumber">short</param>
        /// <param name="nGMTStandardTime">int</param>
        /// <returns>int</returns>
        int GetLocalTimeFromGMTTime(short nSCPNumber, int nGMTStandardTime);

        /// <summary>
        /// Test method
        /// Pushes the message onto the queue.
        /// </summary>
        /// <param name="replyMessage">The reply message.</param>
        void PushMessageOntoQueue(SCPReply replyMessage);

        /// <summary>
        /// Calculates the tag numbers.
        /// </summary>
        /// <param name="nPanelNumber">The panel number.</param>
        ulong[] CalcTagNumbers(int nPanelNumber);

        /// <summary>
        /// Replaces the in-memory command data store with the copy persisted on disk, dropping
        /// changes that were not saved.
        /// </summary>
        void ReloadPersistedDataStoreFromDisc();
    }
}
