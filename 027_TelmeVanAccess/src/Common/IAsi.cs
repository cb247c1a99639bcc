/*
 * Contract for the access system interface that drives panels. It reports whether the event client
 * is available, downloads configuration to a panel, and sends control, door, card, firmware and
 * status commands. Initialise and download calls return a MercuryCmdManager, and the command calls
 * return bool. Single-point calls take one id, while group calls take a dictionary that maps short
 * keys to lists of shorts. Commands address a panel with a short scpId, but downloads and the
 * plain panel calls take an int.
 */
namespace TelmeVan.Access.Common;

using System;
using System.Collections.Generic;

public interface IAsi
{
    bool IsAvaliable { get; }
    TelmeVan.Access.Common.Services.IAccessEventClient EventClient { get; }
    Clients.AccessSystemManagerClient ASMClient { get; }
    /// <summary>
    /// Handlers receive availability as a bool. A subscriber added with += stays referenced by the
    /// implementing object until it is removed with -=.
    /// </summary>
    event EventClientAvailabilityHandler EventClientAvailability;
    bool DoesLocationExist(int PanelNumber);
    bool IsPanelOnline(int Panel);
    bool ToggleDebugLogging(bool enabled, string computerPanelServiceRunning);
    void CreateChannelsAndPanel (int nPanelId);

    /// <summary>
    /// Because bResetIsRequired is an out parameter, every implementation must assign it before
    /// returning normally, so callers can read it straight after the call.
    /// </summary>
    MercuryCmdManager InitializePanel(int nPanelId, bool bResetIfRequired, out bool bResetIsRequired);
    /// <summary>
    /// Each download takes only the panel number, except DownloadTimezones and
    /// DownloadElevatorAccessLevelConfig, which add a short id. All return the same
    /// MercuryCmdManager type that InitializePanel returns.
    /// </summary>
    MercuryCmdManager DownloadSIO(int Panel);
    MercuryCmdManager DownloadSIOInputs(int Panel);
    MercuryCmdManager DownloadSIOOutputs(int Panel);
    MercuryCmdManager DownloadSIOReaders(int Panel);
    MercuryCmdManager DownloadCardDatabase(int Panel);
    MercuryCmdManager DownloadDaylightSavingsTime(int Panel);
    MercuryCmdManager DownloadMonitorPoints(int Panel);
    MercuryCmdManager DownloadControlPoints(int Panel);
    MercuryCmdManager DownloadACRPoints(int Panel);
    MercuryCmdManager DownloadCardFormats(int Panel);
    MercuryCmdManager DownloadHolidays(int Panel);
    MercuryCmdManager DownloadTimezones(int Panel, short timeZone_ID);
    MercuryCmdManager DownloadProcedures(int Panel);
    MercuryCmdManager DownloadTriggers(int Panel);
    MercuryCmdManager DownloadElevatorAccessLevelConfig(int Panel, short ealId);

    bool ResetPanel(int Panel);
    bool SetPanelDateTime(int Panel);
    bool WaitForPanelOnline(int Panel, int Timeout);
    bool WaitForPanelOffline(int Panel, int Timeout);
    void TransactionPollingControl(int nPanel, bool bEnableTransactions);

    //Control Point commands 
    bool ControlPointGlobalModeSetCommand(Dictionary<short, List<short>> mapControllerToControlPoints, ControlPointCommands command, int OnTime, int OffTime, int RepeatCount, AsyncCallback resultHandler);
    /// <summary>
    /// Control point calls name a point by one int id, with no separate panel argument. The
    /// overloads differ only by a trailing AsyncCallback, so passing null for it still selects the
    /// callback overload.
    /// </summary>
    bool ControlPointOn(int ControlPointID);
    bool ControlPointOn(int ControlPointID, AsyncCallback ResultHandler);
    bool ControlPointOff(int ControlPointID);
    bool ControlPointOff(int ControlPointID, AsyncCallback ResultHandler);
    bool ControlPointPulse(int ControlPointID, int PulseTime);
    bool ControlPointPulse(int ControlPointID, int PulseTime, AsyncCallback ResultHandler);
    bool ControlPointRepeatPulse(int ControlPointID, int OnTime, int OffTime, int RepeatCount);
    bool ControlPointRepeatPulse(int ControlPointID, int OnTime, int OffTime, int RepeatCount, AsyncCallback ResultHandler);
    
    //MP & MPG commands
    bool MaskMonitorGlobalSetCommand(Dictionary<short, List<short>> mapControllerToMonitorPoints, bool mask, AsyncCallback resultHandler);
    /// <summary>
    /// SetMonitorPointValues takes in one call the same four int values that the four single
    /// setters above take one at a time.
    /// </summary>
    bool SetMonitorPointMode(int MonitorPointID, int Mode);
    bool SetMonitorPointLogging(int MonitorPointID, int LoggingMode);
    bool SetMonitorPointEntryDelay(int MonitorPointID, int EntryDelay);
    bool SetMonitorPointExitDelay(int MonitorPointID, int ExitDelay);
    bool SetMonitorPointValues(int MonitorPointID, int Mode, int LoggingMode, int EntryDelay, int ExitDelay);
    /// <summary>
    /// MaskMonitorPoint addresses one int id, while MaskMonitorGlobalSetCommand takes the
    /// dictionary form. Neither has an overload without a callback.
    /// </summary>
    bool MaskMonitorPoint(int monitorPointID, bool mask, AsyncCallback resultHandler);

    //ACR/Door  Commands
    bool AccessAreaModifyAreaCommand(short accessAreaId, short areaCommand, int occupancy, AsyncCallback resultHandler);
    /// <summary>
    /// This overload and the one above differ in arity, four arguments against five, so constant
    /// int arguments convert to short and resolve without casts.
    /// </summary>
    bool AccessAreaModifyAreaCommand(short scpId, short areaId, short areaCommand, int occupancy, AsyncCallback resultHandler);
    /// <summary>
    /// Door commands take a short scpId and a short acrMercuryIndex. An int variable passed as
    /// either needs an explicit cast. In the default unchecked context a value above 32767 wraps,
    /// so (short)40000 becomes -25536.
    /// </summary>
    bool AcrModeSetCommand(short scpId, short acrMercuryIndex, short acrMode, AsyncCallback resultHandler);
    bool AcrForcedOpenMaskControlCommand(short scpId, short acrMercuryIndex, short mask, AsyncCallback resultHandler);
    bool AcrHeldOpenMaskControlCommand(short scpId, short acrMercuryIndex, short mask, AsyncCallback resultHandler);
    bool AcrMomentaryUnlockCommand(short scpId, short acrMercuryIndex, short floorNumber, short strikeTime, short heldOpenTime, short heldOpenPreAlarmTime, AsyncCallback resultHandler);
    bool AcrLedModeSetCommand(short scpId, short acrMercuryIndex, short ledMode, AsyncCallback resultHandler);
    bool AcrTemporaryLedControlCommand(short scpId, short acrMercuryIndex, short colorOn, short colorOff, short ticksOn, short ticksOff, short repeatCount, short beepCount, AsyncCallback resultHandler);
    /// <summary>
    /// In the group form each dictionary key appears once, so all indexes for one key must share
    /// one list. Adding the same key twice with Dictionary.Add throws ArgumentException.
    /// </summary>
    bool DoorGroupModeSetCommand(Dictionary<short, List<short>> mapControllerToDoors, short acrMode, AsyncCallback resultHandler);
    bool DoorGroupForcedOpenMaskControlCommand(Dictionary<short, List<short>> mapControllerToDoors, short mask, AsyncCallback resultHandler);
    bool DoorGroupHeldOpenMaskControlCommand(Dictionary<short, List<short>> mapControllerToDoors, short mask, AsyncCallback resultHandler);
    bool DoorGroupMomentaryUnlockCommand(Dictionary<short, List<short>> mapControllerToDoors, short floorNumber, short strikeTime, short heldOpenTime, short heldOpenPreAlarmTime, AsyncCallback resultHandler);
    bool DoorGroupLedModeSetCommand(Dictionary<short, List<short>> mapControllerToDoors, short ledMode, AsyncCallback resultHandler);
    bool DoorGroupTemporaryLedControlCommand(Dictionary<short, List<short>> mapControllerToDoors, short colorOn, short colorOff, short ticksOn, short ticksOff, short repeatCount, short beepCount, AsyncCallback resultHandler);

    bool ElevatorGroupModeSetCommand(Dictionary<short, List<short>> mapControllerToDoors, short acrMode, AsyncCallback resultHandler);
    /// <summary>
    /// ElevatorGroupMomentaryUnlockCommand takes a list of Helper.ElevatorGroupFloor entries
    /// instead of a dictionary. Unlike DoorGroupMomentaryUnlockCommand, it has no floorNumber
    /// argument.
    /// </summary>
    bool ElevatorGroupMomentaryUnlockCommand(List<Helper.ElevatorGroupFloor> elevatorFloors, short strikeTime, short heldOpenTime, short heldOpenPreAlarmTime, AsyncCallback resultHandler);
    bool ElevatorGroupLedModeSetCommand(Dictionary<short, List<short>> mapControllerToDoors, short ledMode, AsyncCallback resultHandler);
    bool ElevatorGroupTemporaryLedControlCommand(Dictionary<short, List<short>> mapControllerToDoors, short colorOn, short colorOff, short ticksOn, short ticksOff, short repeatCount, short beepCount, AsyncCallback resultHandler);

    bool GetPanelServiceComputer(int nPanelNumber, out string ComputerName);
    /// <summary>
    /// Card numbers are Int64 while ids stay short, so a card number above 2147483647 fits here but
    /// would not fit an int.
    /// </summary>
    bool CardDeleteCommand(short scpId, Int64 cardNumber, AsyncCallback resultHandler);
    bool CardAntipassbackFreePassCommand(short scpId, Int64 cardNumber, short areaMercuryIndex, AsyncCallback resultHandler);
    bool CardSetUseLimitCommand(short scpId, Int64 cardNumber, short useCount, AsyncCallback resultHandler);
    bool CardSendHostResponseCommand(short scpId, short acrMercuryIndex, short cardCommand, Int64 cardNumber, AsyncCallback resultHandler);
    bool CardSimulateReadCommand(short scpId, short acrMercuryIndex, short simulateCommand, int time, short cardFormatDbId, Int64 cardNumber, int issueCode, AsyncCallback resultHandler);
    bool CardAccessExceptionListCommand(short scpId, Int64 cardNumber, List<short> entryList, AsyncCallback resultHandler);
    /// <summary>
    /// BuildCardAccessExceptionListMercuryStructure takes the same three inputs as
    /// CardAccessExceptionListCommand and returns a MERC_CMD_CARD_ACCESS_EXCEPTION_LIST.
    /// SendCardAccessExceptionListCommands takes a List of these with one callback for the whole
    /// batch.
    /// </summary>
    MERC_CMD_CARD_ACCESS_EXCEPTION_LIST BuildCardAccessExceptionListMercuryStructure(short scpId, Int64 cardNumber, List<short> entryList);
    bool SendCardAccessExceptionListCommands(List<MERC_CMD_CARD_ACCESS_EXCEPTION_LIST> cmdStructs, AsyncCallback resultHandler);

    bool ScpFirmwareCommand(short scpId, string filename, string computerName);
    bool ScpFirmwareCommand(short scpId, string filename, string computerName, AsyncCallback resultHandler);
    bool SioFirmwareCommand(short scpId, short sioMercuryIndex, string filename, string computerName);
    bool SioFirmwareCommand(short scpId, short sioMercuryIndex, string filename, string computerName, AsyncCallback resultHandler);
    /// <summary>
    /// The Int64 AuthorizationCode has the type that MakeAuthCode returns, and both calls take the
    /// same OEMIOType and int oemCode.
    /// </summary>
    bool OEMCodeCommand(short scpId, OEMIOType ioType, short sioNumber, int oemCode, Int64 AuthorizationCode);
    bool OEMCodeCommand(short scpId, OEMIOType ioType, short sioNumber, int oemCode, Int64 AuthorizationCode, AsyncCallback resultHandler);
    bool AlarmPointGroupSetCommand(Dictionary<short, List<short>> mapControllerToAlarmPoints, short mpgCommand, short overrideArg, AsyncCallback resultHandler);
    bool ProcedureControlCommand(short scpId, short procedureIndex, short command, AsyncCallback resultHandler);
    bool ScpResetPanelCommand(short scpId, AsyncCallback resultHandler);
    bool ScpSetPanelTimeCommand(short scpId, AsyncCallback resultHandler);
    bool ScpSetTransactionLogIndexCommand(short scpId, int index, AsyncCallback resultHandler);
    bool ScpSetCommunicationPasswordCommand(short scpId, string password, AsyncCallback resultHandler);
    bool ScpSetPanelReportId(short scpId, short panelReportId, AsyncCallback resultHandler);
    bool ScpSetOfflineTimeCommand(short scpId, short offlineTime, AsyncCallback resultHandler);
    /// <summary>
    /// Timezone control has three overloads: one id, a list of ids, or a controllerId with a
    /// mercuryTimeZoneId. The first two differ only in the type of the first argument, so passing a
    /// List&lt;short&gt; selects the second.
    /// </summary>
    bool TimeZoneControlCommand(short timezoneId, short timezoneCommand, AsyncCallback resultHandler);
    bool TimeZoneControlCommand(List<short> timezoneIds, short timezoneCommand, AsyncCallback resultHandler);
    bool TimeZoneControlCommand(short controllerId, short mercuryTimeZoneId, short timezoneCommand, AsyncCallback resultHandler);

    /// <summary>
    /// Status requests come in up to four forms, adding a computerName string, an AsyncCallback or
    /// both. A bare null in the last position, as in StatusRequestScpId(id, null), matches both the
    /// string and the callback overloads, so the call does not compile. The same happens with the
    /// three-short forms. Cast the null, as in (AsyncCallback)null.
    /// </summary>
    bool StatusRequestScpId(short scpId);
    bool StatusRequestScpId(short scpId, string computerName);
    bool StatusRequestScpId(short scpId, AsyncCallback resultHandler);
    bool StatusRequestScpId(short scpId, string computerName, AsyncCallback resultHandler);
    bool StatusRequestTransactionLog(short scpId);
    bool StatusRequestTransactionLog(short scpId, string computerName);
    bool StatusRequestTransactionLog(short scpId, AsyncCallback resultHandler);
    bool StatusRequestTransactionLog(short scpId, string computerName, AsyncCallback resultHandler);
    bool StatusRequestSioCommunicationsDriver(short scpId);
    bool StatusRequestSioCommunicationsDriver(short scpId, string computerName);
    bool StatusRequestSioCommunicationsDriver(short scpId, AsyncCallback resultHandler);
    bool StatusRequestSioCommunicationsDriver(short scpId, string computerName, AsyncCallback resultHandler);
    bool StatusRequestSio(short scpId, short firstSio, short count);
    bool StatusRequestSio(short scpId, short firstSio, short count, string computerName);
    bool StatusRequestSio(short scpId, short firstSio, short count, AsyncCallback resultHandler);
    bool StatusRequestSio(short scpId, short firstSio, short count, string computerName, AsyncCallback resultHandler);
    bool StatusRequestMonitorPoint(short scpId, short firstMonitorPoint, short count);
    bool StatusRequestMonitorPoint(short scpId, short firstMonitorPoint, short count, string computerName);
    bool StatusRequestMonitorPoint(short scpId, short firstMonitorPoint, short count, AsyncCallback resultHandler);
    bool StatusRequestMonitorPoint(short scpId, short firstMonitorPoint, short count, string computerName, AsyncCallback resultHandler);
    bool StatusRequestControlPoint(short scpId, short firstControlPoint, short count);
    bool StatusRequestControlPoint(short scpId, short firstControlPoint, short count, string computerName);
    bool StatusRequestControlPoint(short scpId, short firstControlPoint, short count, AsyncCallback resultHandler);
    bool StatusRequestControlPoint(short scpId, short firstControlPoint, short count, string computerName, AsyncCallback resultHandler);
    bool StatusRequestAcr(short scpId, short firstAcr, short count);
    bool StatusRequestAcr(short scpId, short firstAcr, short count, string computerName);
    bool StatusRequestAcr(short scpId, short firstAcr, short count, AsyncCallback resultHandler);
    bool StatusRequestAcr(short scpId, short firstAcr, short count, string computerName, AsyncCallback resultHandler);
    /// <summary>
    /// This StatusRequestAcr overload takes a prepared List&lt;MercuryCmd&gt; instead of a panel
    /// and a range, and exists only with computerName and callback.
    /// </summary>
    bool StatusRequestAcr(List<MercuryCmd> mercCmdList, string computerName, AsyncCallback resultHandler);
    /// <summary>
    /// StatusRequestTimezone and StatusRequestAccessArea have only the plain and callback forms,
    /// with no computerName overloads.
    /// </summary>
    bool StatusRequestTimezone(short scpId, short firstTimezone, short count);
    bool StatusRequestTimezone(short scpId, short firstTimezone, short count, AsyncCallback resultHandler);
    bool StatusRequestUserTag(short scpId);
    bool StatusRequestUserTag(short scpId, string computerName);
    bool StatusRequestUserTag(short scpId, AsyncCallback resultHandler);
    bool StatusRequestUserTag(short scpId, string computerName, AsyncCallback resultHandler);
    bool StatusRequestMonitorPointGroup(short scpId, short firstMpg, short count);
    bool StatusRequestMonitorPointGroup(short scpId, short firstMpg, short count, string computerName);
    bool StatusRequestMonitorPointGroup(short scpId, short firstMpg, short count, AsyncCallback resultHandler);
    bool StatusRequestMonitorPointGroup(short scpId, short firstMpg, short count, string computerName, AsyncCallback resultHandler);
    bool StatusRequestAccessArea(short scpId, short firstAccessArea, short count);
    bool StatusRequestAccessArea(short scpId, short firstAccessArea, short count, AsyncCallback resultHandler);

    void DetachPanelIfAttached(short nChannelID, short nPanelID, string sPanelServiceComputer);
    /// <summary>
    /// AttachSCP receives an Action&lt;MercuryCmd&gt; that the implementation can invoke with
    /// MercuryCmd objects. A caller can collect them by passing list.Add of a
    /// List&lt;MercuryCmd&gt;.
    /// </summary>
    void AttachSCP(int panel, bool attach, Action<MercuryCmd> addCommandAction);
    Int64 MakeAuthCode(OEMIOType ioType, int oemCode, Int64 mercuryAuthorizationCode, OEMAuthProductID productId, Int64 nSerialNumber, string sPanelServiceComputer);
}
