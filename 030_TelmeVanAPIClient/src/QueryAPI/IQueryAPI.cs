namespace TelmeVan.APIClient.QueryAPI {
    using System;
    using System.CodeDom.Compiler;
    using System.ServiceModel;

    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [ServiceContractAttribute(ConfigurationName="QueryAPI.IQueryAPI")]
    public interface IQueryAPI {

        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_Elevator", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_ElevatorResponse")]
        bool StatusRequest_Elevator(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_Cabinet", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_CabinetResponse")]
        bool StatusRequest_Cabinet(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_IndicatorIcon", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_IndicatorIconResponse")]
        bool StatusRequest_IndicatorIcon(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_MonitorPointGroup", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_MonitorPointGroupResponse")]
        bool StatusRequest_MonitorPointGroup(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_AlarmPointGroup", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_AlarmPointGroupResponse")]
        bool StatusRequest_AlarmPointGroup(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_TimeZone", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_TimeZoneResponse")]
        bool StatusRequest_TimeZone(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_AccessArea", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_AccessAreaResponse")]
        bool StatusRequest_AccessArea(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_DoorGroup", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_DoorGroupResponse")]
        bool StatusRequest_DoorGroup(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GetCachedPointStatus", ReplyAction="http://tempuri.org/IQueryAPI/GetCachedPointStatusResponse")]
        bool GetCachedPointStatus(out string statusOne, out string statusTwo, out System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, string>> statusList, string authUserName, string password, short namespaceID, short nodeID);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/SetCachedPointStatus", ReplyAction="http://tempuri.org/IQueryAPI/SetCachedPointStatusResponse")]
        bool SetCachedPointStatus(string authUserName, string password, short namespaceID, short nodeID, string statusOne, string statusTwo, System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, string>> statusList);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_RetrieveNotesForAlarm", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_RetrieveNotesForAlarmResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.AlarmNote> AlarmAck_RetrieveNotesForAlarm(string authUserName, string password, long alarmId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_RetrieveAlarmDetails", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_RetrieveAlarmDetailsResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.AlarmDetail> AlarmAck_RetrieveAlarmDetails(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_RetrieveAlarmResponses", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_RetrieveAlarmResponsesResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.AlarmResponse> AlarmAck_RetrieveAlarmResponses(string authUserName, string password, short sourceTypeId, short transactionTypeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_AcknowledgeAlarm", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_AcknowledgeAlarmResponse")]
        TelmeVan.API.Enums.UserValidationResult AlarmAck_AcknowledgeAlarm(string authUserName, string password, long alarmId, string userName, string hashPassword);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_ClearAlarm", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_ClearAlarmResponse")]
        TelmeVan.API.Enums.UserValidationResult AlarmAck_ClearAlarm(string authUserName, string password, long alarmId, string userName, string hashPassword);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_AddNoteToAlarm", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_AddNoteToAlarmResponse")]
        TelmeVan.API.Enums.UserValidationResult AlarmAck_AddNoteToAlarm(string authUserName, string password, long alarmId, string userName, string hashPassword, bool savedResponse, string response, int responseId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_UserCanAddNotes", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_UserCanAddNotesResponse")]
        bool AlarmAck_UserCanAddNotes(string authUserName, string password, string userName);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_UserCanClear", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_UserCanClearResponse")]
        bool AlarmAck_UserCanClear(string authUserName, string password, long alarmId, string userName);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AlarmAck_UserCanAcknowledge", ReplyAction="http://tempuri.org/IQueryAPI/AlarmAck_UserCanAcknowledgeResponse")]
        bool AlarmAck_UserCanAcknowledge(string authUserName, string password, long alarmId, string userName);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GetUserSalt", ReplyAction="http://tempuri.org/IQueryAPI/GetUserSaltResponse")]
        string GetUserSalt(string userId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ValidateUser", ReplyAction="http://tempuri.org/IQueryAPI/ValidateUserResponse")]
        TelmeVan.API.Enums.UserValidationResult ValidateUser(string userId, string hashPassword);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ServerProperties", ReplyAction="http://tempuri.org/IQueryAPI/ServerPropertiesResponse")]
        TelmeVan.API.Enums.ProductType ServerProperties(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/TotalNumberOfLicenses", ReplyAction="http://tempuri.org/IQueryAPI/TotalNumberOfLicensesResponse")]
        int TotalNumberOfLicenses();
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ExacqIsLicensed", ReplyAction="http://tempuri.org/IQueryAPI/ExacqIsLicensedResponse")]
        bool ExacqIsLicensed();
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/RackArmorIsLicensed", ReplyAction="http://tempuri.org/IQueryAPI/RackArmorIsLicensedResponse")]
        bool RackArmorIsLicensed();
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/TotalMobileReaderLicenses", ReplyAction="http://tempuri.org/IQueryAPI/TotalMobileReaderLicensesResponse")]
        int TotalMobileReaderLicenses();
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ResidentManagerMobileTotalLicenses", ReplyAction="http://tempuri.org/IQueryAPI/ResidentManagerMobileTotalLicensesResponse")]
        int ResidentManagerMobileTotalLicenses();
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/TotalResidentDoorLicenses", ReplyAction="http://tempuri.org/IQueryAPI/TotalResidentDoorLicensesResponse")]
        int TotalResidentDoorLicenses();
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumerateResidentDoorLockSerialNumbers", ReplyAction="http://tempuri.org/IQueryAPI/EnumerateResidentDoorLockSerialNumbersResponse")]
        System.Collections.Generic.List<string> EnumerateResidentDoorLockSerialNumbers(string authUsername, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ResidentDoorFilterSerials", ReplyAction="http://tempuri.org/IQueryAPI/ResidentDoorFilterSerialsResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.ResidentDoor> ResidentDoorFilterSerials(string authUsername, string password, System.Collections.Generic.List<string> serials);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/SearchResidentDoors", ReplyAction="http://tempuri.org/IQueryAPI/SearchResidentDoorsResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.ResidentDoor> SearchResidentDoors(string authUsername, string password, System.Collections.Generic.List<string> searchTerms, System.Nullable<int> pageSize, System.Nullable<int> pageNumber);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumerateUserRoles", ReplyAction="http://tempuri.org/IQueryAPI/EnumerateUserRolesResponse")]
        System.Collections.Generic.List<int> EnumerateUserRoles(string authUsername, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GetNodeIdFromSerialNumber", ReplyAction="http://tempuri.org/IQueryAPI/GetNodeIdFromSerialNumberResponse")]
        System.Nullable<short> GetNodeIdFromSerialNumber(string authUsername, string password, string serial);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumerateBuildings", ReplyAction="http://tempuri.org/IQueryAPI/EnumerateBuildingsResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.Building> EnumerateBuildings(string username, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/NodeRead", ReplyAction="http://tempuri.org/IQueryAPI/NodeReadResponse")]
        TelmeVan.API.Objects.Node NodeRead(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/NodeEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/NodeEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> NodeEnumerate(string authUserName, string password, short namspaceId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/NamespaceEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/NamespaceEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> NamespaceEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/SiteEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/SiteEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> SiteEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/SiteRead", ReplyAction="http://tempuri.org/IQueryAPI/SiteReadResponse")]
        TelmeVan.API.Objects.Site SiteRead(string authUserName, string password, short siteId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumChannelsForSite", ReplyAction="http://tempuri.org/IQueryAPI/EnumChannelsForSiteResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumChannelsForSite(string authUserName, string password, short siteId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ChannelEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/ChannelEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> ChannelEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ChannelRead", ReplyAction="http://tempuri.org/IQueryAPI/ChannelReadResponse")]
        TelmeVan.API.Objects.Channel ChannelRead(string authUserName, string password, short channelId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumControllersForChannel", ReplyAction="http://tempuri.org/IQueryAPI/EnumControllersForChannelResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumControllersForChannel(string authUserName, string password, short channelId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ControllerEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/ControllerEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> ControllerEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ControllerRead", ReplyAction="http://tempuri.org/IQueryAPI/ControllerReadResponse")]
        TelmeVan.API.Objects.Controller ControllerRead(string authUserName, string password, short controllerId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumIoBoardsForController", ReplyAction="http://tempuri.org/IQueryAPI/EnumIoBoardsForControllerResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumIoBoardsForController(string authUserName, string password, short controllerId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumMonitorPointsForController", ReplyAction="http://tempuri.org/IQueryAPI/EnumMonitorPointsForControllerResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumMonitorPointsForController(string authUserName, string password, short controllerId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumControlPointsController", ReplyAction="http://tempuri.org/IQueryAPI/EnumControlPointsControllerResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumControlPointsController(string authUserName, string password, short controllerId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumDoorsForController", ReplyAction="http://tempuri.org/IQueryAPI/EnumDoorsForControllerResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumDoorsForController(string authUserName, string password, short controllerId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumElevatorsForController", ReplyAction="http://tempuri.org/IQueryAPI/EnumElevatorsForControllerResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumElevatorsForController(string authUserName, string password, short controllerId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/IoBoardEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/IoBoardEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> IoBoardEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/IoBoardRead", ReplyAction="http://tempuri.org/IQueryAPI/IoBoardReadResponse")]
        TelmeVan.API.Objects.IoBoard IoBoardRead(string authUserName, string password, short ioBoardId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumInputsForIoBoard", ReplyAction="http://tempuri.org/IQueryAPI/EnumInputsForIoBoardResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumInputsForIoBoard(string authUserName, string password, short ioBoardId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumOutputsForIoBoard", ReplyAction="http://tempuri.org/IQueryAPI/EnumOutputsForIoBoardResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumOutputsForIoBoard(string authUserName, string password, short ioBoardId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumReadersForIoBoard", ReplyAction="http://tempuri.org/IQueryAPI/EnumReadersForIoBoardResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumReadersForIoBoard(string authUserName, string password, short ioBoardId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/InputEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/InputEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> InputEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/InputRead", ReplyAction="http://tempuri.org/IQueryAPI/InputReadResponse")]
        TelmeVan.API.Objects.InputPoint InputRead(string authUserName, string password, short inputId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/OutputEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/OutputEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> OutputEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/OutputRead", ReplyAction="http://tempuri.org/IQueryAPI/OutputReadResponse")]
        TelmeVan.API.Objects.OutputPoint OutputRead(string authUserName, string password, short outputId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ReaderEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/ReaderEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> ReaderEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ReaderRead", ReplyAction="http://tempuri.org/IQueryAPI/ReaderReadResponse")]
        TelmeVan.API.Objects.Reader ReaderRead(string authUserName, string password, short readerId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/MonitorPointEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/MonitorPointEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> MonitorPointEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/MonitorPointRead", ReplyAction="http://tempuri.org/IQueryAPI/MonitorPointReadResponse")]
        TelmeVan.API.Objects.MonitorPoint MonitorPointRead(string authUserName, string password, short monitorPointId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ControlPointEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/ControlPointEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> ControlPointEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ControlPointRead", ReplyAction="http://tempuri.org/IQueryAPI/ControlPointReadResponse")]
        TelmeVan.API.Objects.ControlPoint ControlPointRead(string authUserName, string password, short controlPointId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/DoorEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/DoorEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> DoorEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/DoorRead", ReplyAction="http://tempuri.org/IQueryAPI/DoorReadResponse")]
        TelmeVan.API.Objects.Door DoorRead(string authUserName, string password, short doorId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ElevatorEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/ElevatorEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> ElevatorEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ElevatorRead", ReplyAction="http://tempuri.org/IQueryAPI/ElevatorReadResponse")]
        TelmeVan.API.Objects.Elevator ElevatorRead(string authUserName, string password, short elevatorId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/CabinetEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/CabinetEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> CabinetEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/CabinetRead", ReplyAction="http://tempuri.org/IQueryAPI/CabinetReadResponse")]
        TelmeVan.API.Objects.Cabinet CabinetRead(string authUserName, string password, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/LinkedEngageNdeEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/LinkedEngageNdeEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> LinkedEngageNdeEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/LinkedSchlageControlEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/LinkedSchlageControlEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> LinkedSchlageControlEnumerate(string authUserName, string password);

        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/LinkedEngageLeEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/LinkedEngageLeEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> LinkedEngageLeEnumerate(string authUsername, string password);

        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/LinkedEngageEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/LinkedEngageEnumerateResponse")]
        System.Collections.Generic.Dictionary<System.Tuple<short, short>, string> LinkedEngageEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/LinkedEngageRead", ReplyAction="http://tempuri.org/IQueryAPI/LinkedEngageReadResponse")]
        TelmeVan.API.Objects.LinkedEngage LinkedEngageRead(string authUserName, string password, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/ResidentDoorEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/ResidentDoorEnumerateResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.ResidentDoor> ResidentDoorEnumerate(string authUsername, string password, System.Nullable<int> pageSize, System.Nullable<int> pageNumber);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/IndicatorIconEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/IndicatorIconEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> IndicatorIconEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/IndicatorIconRead", ReplyAction="http://tempuri.org/IQueryAPI/IndicatorIconReadResponse")]
        TelmeVan.API.Objects.Indicator_Icon IndicatorIconRead(string authUserName, string password, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/IndicatorIconEnumerateFromPointId", ReplyAction="http://tempuri.org/IQueryAPI/IndicatorIconEnumerateFromPointIdResponse")]
        System.Collections.Generic.Dictionary<short, string> IndicatorIconEnumerateFromPointId(string authUserName, string password, short nodeId, short namespaceId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/IndicatorIconPointEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/IndicatorIconPointEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> IndicatorIconPointEnumerate(string authUserName, string password, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/MonitorPointGroupEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/MonitorPointGroupEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> MonitorPointGroupEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/MonitorPointGroupRead", ReplyAction="http://tempuri.org/IQueryAPI/MonitorPointGroupReadResponse")]
        TelmeVan.API.Objects.MonitorPointGroup MonitorPointGroupRead(string authUserName, string password, short monitorPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumMonitorPointsForMpg", ReplyAction="http://tempuri.org/IQueryAPI/EnumMonitorPointsForMpgResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumMonitorPointsForMpg(string authUserName, string password, short monitorPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumDoorsForMpg", ReplyAction="http://tempuri.org/IQueryAPI/EnumDoorsForMpgResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumDoorsForMpg(string authUserName, string password, short monitorPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalAlarmPointEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/GlobalAlarmPointEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> GlobalAlarmPointEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalAlarmPointRead", ReplyAction="http://tempuri.org/IQueryAPI/GlobalAlarmPointReadResponse")]
        TelmeVan.API.Objects.GlobalAlarmPointGroup GlobalAlarmPointRead(string authUserName, string password, short globalMonitorPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumMonitorPointsForAlarmPointGroup", ReplyAction="http://tempuri.org/IQueryAPI/EnumMonitorPointsForAlarmPointGroupResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumMonitorPointsForAlarmPointGroup(string authUserName, string password, short globalMonitorPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumDoorPointsForAlarmPointGroup", ReplyAction="http://tempuri.org/IQueryAPI/EnumDoorPointsForAlarmPointGroupResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumDoorPointsForAlarmPointGroup(string authUserName, string password, short globalMonitorPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalMonitorPointEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/GlobalMonitorPointEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> GlobalMonitorPointEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalMonitorPointRead", ReplyAction="http://tempuri.org/IQueryAPI/GlobalMonitorPointReadResponse")]
        TelmeVan.API.Objects.GlobalMonitorPointGroup GlobalMonitorPointRead(string authUserName, string password, short globalMonitorPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumMonitorPointsForGroup", ReplyAction="http://tempuri.org/IQueryAPI/EnumMonitorPointsForGroupResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumMonitorPointsForGroup(string authUserName, string password, short globalMonitorPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalControlPointEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/GlobalControlPointEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> GlobalControlPointEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalControlPointRead", ReplyAction="http://tempuri.org/IQueryAPI/GlobalControlPointReadResponse")]
        TelmeVan.API.Objects.GlobalControlPointGroup GlobalControlPointRead(string authUserName, string password, short globalControlPointId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumControlPointsForGroup", ReplyAction="http://tempuri.org/IQueryAPI/EnumControlPointsForGroupResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumControlPointsForGroup(string authUserName, string password, short globalControlPointGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalDoorGroupEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/GlobalDoorGroupEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> GlobalDoorGroupEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalDoorGroupRead", ReplyAction="http://tempuri.org/IQueryAPI/GlobalDoorGroupReadResponse")]
        TelmeVan.API.Objects.GlobalDoorGroup GlobalDoorGroupRead(string authUserName, string password, short globalDoorGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumDoorsForGroup", ReplyAction="http://tempuri.org/IQueryAPI/EnumDoorsForGroupResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumDoorsForGroup(string authUserName, string password, short globalDoorGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalElevatorGroupEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/GlobalElevatorGroupEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> GlobalElevatorGroupEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/GlobalElevatorGroupRead", ReplyAction="http://tempuri.org/IQueryAPI/GlobalElevatorGroupReadResponse")]
        TelmeVan.API.Objects.GlobalElevatorGroup GlobalElevatorGroupRead(string authUserName, string password, short globalElevatorGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumElevatorsForGroup", ReplyAction="http://tempuri.org/IQueryAPI/EnumElevatorsForGroupResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumElevatorsForGroup(string authUserName, string password, short globalElevatorGroupId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AccessAreaEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/AccessAreaEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> AccessAreaEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AccessAreaRead", ReplyAction="http://tempuri.org/IQueryAPI/AccessAreaReadResponse")]
        TelmeVan.API.Objects.AccessArea AccessAreaRead(string authUserName, string password, short accessAreaId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/TimeZoneEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/TimeZoneEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> TimeZoneEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/TimeZoneRead", ReplyAction="http://tempuri.org/IQueryAPI/TimeZoneReadResponse")]
        TelmeVan.API.Objects.TimeZone TimeZoneRead(string authUserName, string password, short timeZoneId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumIntervalsForTimeZone", ReplyAction="http://tempuri.org/IQueryAPI/EnumIntervalsForTimeZoneResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumIntervalsForTimeZone(string authUserName, string password, short timeZoneId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumHolidaysForTimeZone", ReplyAction="http://tempuri.org/IQueryAPI/EnumHolidaysForTimeZoneResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumHolidaysForTimeZone(string authUserName, string password, short timeZoneId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumControllersForTimeZone", ReplyAction="http://tempuri.org/IQueryAPI/EnumControllersForTimeZoneResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumControllersForTimeZone(string authUserName, string password, short timeZoneId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/TimeZoneIntervalRead", ReplyAction="http://tempuri.org/IQueryAPI/TimeZoneIntervalReadResponse")]
        TelmeVan.API.Objects.TimeZoneInterval TimeZoneIntervalRead(string authUserName, string password, short timeZoneIntervalId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/EnumHolidaysForTimeZoneInterval", ReplyAction="http://tempuri.org/IQueryAPI/EnumHolidaysForTimeZoneIntervalResponse")]
        System.Collections.Generic.Dictionary<short, string> EnumHolidaysForTimeZoneInterval(string authUserName, string password, short timeZoneIntervalId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/HolidayEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/HolidayEnumerateResponse")]
        System.Collections.Generic.Dictionary<short, string> HolidayEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/HolidayRead", ReplyAction="http://tempuri.org/IQueryAPI/HolidayReadResponse")]
        TelmeVan.API.Objects.Holiday HolidayRead(string authUserName, string password, short holidayId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/AcrModeEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/AcrModeEnumerateResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.AcrMode> AcrModeEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/TimeZoneCommandEnumerate", ReplyAction="http://tempuri.org/IQueryAPI/TimeZoneCommandEnumerateResponse")]
        System.Collections.Generic.List<TelmeVan.API.Objects.TimeZoneCommand> TimeZoneCommandEnumerate(string authUserName, string password);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_Controller", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_ControllerResponse")]
        bool StatusRequest_Controller(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_IoBoard", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_IoBoardResponse")]
        bool StatusRequest_IoBoard(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_MonitorPoint", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_MonitorPointResponse")]
        bool StatusRequest_MonitorPoint(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_ControlPoint", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_ControlPointResponse")]
        bool StatusRequest_ControlPoint(string authUserName, string password, short namespaceId, short nodeId);
        
        [OperationContractAttribute(Action="http://tempuri.org/IQueryAPI/StatusRequest_Door", ReplyAction="http://tempuri.org/IQueryAPI/StatusRequest_DoorResponse")]
        bool StatusRequest_Door(string authUserName, string password, short namespaceId, short nodeId);
    }
}
