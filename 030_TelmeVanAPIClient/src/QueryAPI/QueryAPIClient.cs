namespace TelmeVan.APIClient.QueryAPI {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class QueryAPIClient : System.ServiceModel.ClientBase<IQueryAPI>, IQueryAPI {

        public QueryAPIClient() {
        }

        public QueryAPIClient(string endpointConfigurationName) :
                base(endpointConfigurationName) {
        }

        public QueryAPIClient(string endpointConfigurationName, string remoteAddress) :
                base(endpointConfigurationName, remoteAddress) {
        }

        public QueryAPIClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
                base(endpointConfigurationName, remoteAddress) {
        }

        public QueryAPIClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
                base(binding, remoteAddress) {
        }

        public bool StatusRequest_Elevator(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_Elevator(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_Cabinet(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_Cabinet(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_IndicatorIcon(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_IndicatorIcon(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_MonitorPointGroup(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_MonitorPointGroup(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_AlarmPointGroup(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_AlarmPointGroup(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_TimeZone(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_TimeZone(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_AccessArea(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_AccessArea(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_DoorGroup(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_DoorGroup(authUserName, password, namespaceId, nodeId);
        }
        
        public bool GetCachedPointStatus(out string statusOne, out string statusTwo, out System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, string>> statusList, string authUserName, string password, short namespaceID, short nodeID) {
            return base.Channel.GetCachedPointStatus(out statusOne, out statusTwo, out statusList, authUserName, password, namespaceID, nodeID);
        }

        public bool SetCachedPointStatus(string authUserName, string password, short namespaceID, short nodeID, string statusOne, string statusTwo, System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, string>> statusList) {
            return base.Channel.SetCachedPointStatus(authUserName, password, namespaceID, nodeID, statusOne, statusTwo, statusList);
        }
        
        public System.Collections.Generic.List<TelmeVan.API.Objects.AlarmNote> AlarmAck_RetrieveNotesForAlarm(string authUserName, string password, long alarmId) {
            return base.Channel.AlarmAck_RetrieveNotesForAlarm(authUserName, password, alarmId);
        }

        public System.Collections.Generic.List<TelmeVan.API.Objects.AlarmDetail> AlarmAck_RetrieveAlarmDetails(string authUserName, string password) {
            return base.Channel.AlarmAck_RetrieveAlarmDetails(authUserName, password);
        }

        public System.Collections.Generic.List<TelmeVan.API.Objects.AlarmResponse> AlarmAck_RetrieveAlarmResponses(string authUserName, string password, short sourceTypeId, short transactionTypeId) {
            return base.Channel.AlarmAck_RetrieveAlarmResponses(authUserName, password, sourceTypeId, transactionTypeId);
        }

        public TelmeVan.API.Enums.UserValidationResult AlarmAck_AcknowledgeAlarm(string authUserName, string password, long alarmId, string userName, string hashPassword) {
            return base.Channel.AlarmAck_AcknowledgeAlarm(authUserName, password, alarmId, userName, hashPassword);
        }
        
        public TelmeVan.API.Enums.UserValidationResult AlarmAck_ClearAlarm(string authUserName, string password, long alarmId, string userName, string hashPassword) {
            return base.Channel.AlarmAck_ClearAlarm(authUserName, password, alarmId, userName, hashPassword);
        }
        
        public TelmeVan.API.Enums.UserValidationResult AlarmAck_AddNoteToAlarm(string authUserName, string password, long alarmId, string userName, string hashPassword, bool savedResponse, string response, int responseId) {
            return base.Channel.AlarmAck_AddNoteToAlarm(authUserName, password, alarmId, userName, hashPassword, savedResponse, response, responseId);
        }
        
        public bool AlarmAck_UserCanAddNotes(string authUserName, string password, string userName) {
            return base.Channel.AlarmAck_UserCanAddNotes(authUserName, password, userName);
        }

        public bool AlarmAck_UserCanClear(string authUserName, string password, long alarmId, string userName) {
            return base.Channel.AlarmAck_UserCanClear(authUserName, password, alarmId, userName);
        }

        public bool AlarmAck_UserCanAcknowledge(string authUserName, string password, long alarmId, string userName) {
            return base.Channel.AlarmAck_UserCanAcknowledge(authUserName, password, alarmId, userName);
        }

        public string GetUserSalt(string userId) {
            return base.Channel.GetUserSalt(userId);
        }

        public TelmeVan.API.Enums.UserValidationResult ValidateUser(string userId, string hashPassword) {
            return base.Channel.ValidateUser(userId, hashPassword);
        }

        public TelmeVan.API.Enums.ProductType ServerProperties(string authUserName, string password) {
            return base.Channel.ServerProperties(authUserName, password);
        }

        public int TotalNumberOfLicenses() {
            return base.Channel.TotalNumberOfLicenses();
        }

        public bool ExacqIsLicensed() {
            return base.Channel.ExacqIsLicensed();
        }

        public bool RackArmorIsLicensed() {
            return base.Channel.RackArmorIsLicensed();
        }

        public int TotalMobileReaderLicenses() {
            return base.Channel.TotalMobileReaderLicenses();
        }

        public int ResidentManagerMobileTotalLicenses() {
            return base.Channel.ResidentManagerMobileTotalLicenses();
        }

        public int TotalResidentDoorLicenses() {
            return base.Channel.TotalResidentDoorLicenses();
        }

        public System.Collections.Generic.List<string> EnumerateResidentDoorLockSerialNumbers(string authUsername, string password) {
            return base.Channel.EnumerateResidentDoorLockSerialNumbers(authUsername, password);
        }

        public System.Collections.Generic.List<TelmeVan.API.Objects.ResidentDoor> ResidentDoorFilterSerials(string authUsername, string password, System.Collections.Generic.List<string> serials) {
            return base.Channel.ResidentDoorFilterSerials(authUsername, password, serials);
        }

        public System.Collections.Generic.List<TelmeVan.API.Objects.ResidentDoor> SearchResidentDoors(string authUsername, string password, System.Collections.Generic.List<string> searchTerms, System.Nullable<int> pageSize, System.Nullable<int> pageNumber) {
            return base.Channel.SearchResidentDoors(authUsername, password, searchTerms, pageSize, pageNumber);
        }

        public System.Collections.Generic.List<int> EnumerateUserRoles(string authUsername, string password) {
            return base.Channel.EnumerateUserRoles(authUsername, password);
        }

        public System.Nullable<short> GetNodeIdFromSerialNumber(string authUsername, string password, string serial) {
            return base.Channel.GetNodeIdFromSerialNumber(authUsername, password, serial);
        }

        public System.Collections.Generic.List<TelmeVan.API.Objects.Building> EnumerateBuildings(string username, string password) {
            return base.Channel.EnumerateBuildings(username, password);
        }

        public TelmeVan.API.Objects.Node NodeRead(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.NodeRead(authUserName, password, namespaceId, nodeId);
        }

        public System.Collections.Generic.Dictionary<short, string> NodeEnumerate(string authUserName, string password, short namspaceId) {
            return base.Channel.NodeEnumerate(authUserName, password, namspaceId);
        }

        public System.Collections.Generic.Dictionary<short, string> NamespaceEnumerate(string authUserName, string password) {
            return base.Channel.NamespaceEnumerate(authUserName, password);
        }

        public System.Collections.Generic.Dictionary<short, string> SiteEnumerate(string authUserName, string password) {
            return base.Channel.SiteEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Site SiteRead(string authUserName, string password, short siteId) {
            return base.Channel.SiteRead(authUserName, password, siteId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumChannelsForSite(string authUserName, string password, short siteId) {
            return base.Channel.EnumChannelsForSite(authUserName, password, siteId);
        }

        public System.Collections.Generic.Dictionary<short, string> ChannelEnumerate(string authUserName, string password) {
            return base.Channel.ChannelEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Channel ChannelRead(string authUserName, string password, short channelId) {
            return base.Channel.ChannelRead(authUserName, password, channelId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumControllersForChannel(string authUserName, string password, short channelId) {
            return base.Channel.EnumControllersForChannel(authUserName, password, channelId);
        }

        public System.Collections.Generic.Dictionary<short, string> ControllerEnumerate(string authUserName, string password) {
            return base.Channel.ControllerEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Controller ControllerRead(string authUserName, string password, short controllerId) {
            return base.Channel.ControllerRead(authUserName, password, controllerId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumIoBoardsForController(string authUserName, string password, short controllerId) {
            return base.Channel.EnumIoBoardsForController(authUserName, password, controllerId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumMonitorPointsForController(string authUserName, string password, short controllerId) {
            return base.Channel.EnumMonitorPointsForController(authUserName, password, controllerId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumControlPointsController(string authUserName, string password, short controllerId) {
            return base.Channel.EnumControlPointsController(authUserName, password, controllerId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumDoorsForController(string authUserName, string password, short controllerId) {
            return base.Channel.EnumDoorsForController(authUserName, password, controllerId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumElevatorsForController(string authUserName, string password, short controllerId) {
            return base.Channel.EnumElevatorsForController(authUserName, password, controllerId);
        }

        public System.Collections.Generic.Dictionary<short, string> IoBoardEnumerate(string authUserName, string password) {
            return base.Channel.IoBoardEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.IoBoard IoBoardRead(string authUserName, string password, short ioBoardId) {
            return base.Channel.IoBoardRead(authUserName, password, ioBoardId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumInputsForIoBoard(string authUserName, string password, short ioBoardId) {
            return base.Channel.EnumInputsForIoBoard(authUserName, password, ioBoardId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumOutputsForIoBoard(string authUserName, string password, short ioBoardId) {
            return base.Channel.EnumOutputsForIoBoard(authUserName, password, ioBoardId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumReadersForIoBoard(string authUserName, string password, short ioBoardId) {
            return base.Channel.EnumReadersForIoBoard(authUserName, password, ioBoardId);
        }

        public System.Collections.Generic.Dictionary<short, string> InputEnumerate(string authUserName, string password) {
            return base.Channel.InputEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.InputPoint InputRead(string authUserName, string password, short inputId) {
            return base.Channel.InputRead(authUserName, password, inputId);
        }

        public System.Collections.Generic.Dictionary<short, string> OutputEnumerate(string authUserName, string password) {
            return base.Channel.OutputEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.OutputPoint OutputRead(string authUserName, string password, short outputId) {
            return base.Channel.OutputRead(authUserName, password, outputId);
        }

        public System.Collections.Generic.Dictionary<short, string> ReaderEnumerate(string authUserName, string password) {
            return base.Channel.ReaderEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Reader ReaderRead(string authUserName, string password, short readerId) {
            return base.Channel.ReaderRead(authUserName, password, readerId);
        }

        public System.Collections.Generic.Dictionary<short, string> MonitorPointEnumerate(string authUserName, string password) {
            return base.Channel.MonitorPointEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.MonitorPoint MonitorPointRead(string authUserName, string password, short monitorPointId) {
            return base.Channel.MonitorPointRead(authUserName, password, monitorPointId);
        }

        public System.Collections.Generic.Dictionary<short, string> ControlPointEnumerate(string authUserName, string password) {
            return base.Channel.ControlPointEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.ControlPoint ControlPointRead(string authUserName, string password, short controlPointId) {
            return base.Channel.ControlPointRead(authUserName, password, controlPointId);
        }

        public System.Collections.Generic.Dictionary<short, string> DoorEnumerate(string authUserName, string password) {
            return base.Channel.DoorEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Door DoorRead(string authUserName, string password, short doorId) {
            return base.Channel.DoorRead(authUserName, password, doorId);
        }

        public System.Collections.Generic.Dictionary<short, string> ElevatorEnumerate(string authUserName, string password) {
            return base.Channel.ElevatorEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Elevator ElevatorRead(string authUserName, string password, short elevatorId) {
            return base.Channel.ElevatorRead(authUserName, password, elevatorId);
        }

        public System.Collections.Generic.Dictionary<short, string> CabinetEnumerate(string authUserName, string password) {
            return base.Channel.CabinetEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Cabinet CabinetRead(string authUserName, string password, short nodeId) {
            return base.Channel.CabinetRead(authUserName, password, nodeId);
        }

        public System.Collections.Generic.Dictionary<short, string> LinkedEngageNdeEnumerate(string authUserName, string password) {
            return base.Channel.LinkedEngageNdeEnumerate(authUserName, password);
        }

        public System.Collections.Generic.Dictionary<short, string> LinkedSchlageControlEnumerate(string authUserName, string password) {
            return base.Channel.LinkedSchlageControlEnumerate(authUserName, password);
        }

        public System.Collections.Generic.Dictionary<short, string> LinkedEngageLeEnumerate(string authUsername, string password) {
            return base.Channel.LinkedEngageLeEnumerate(authUsername, password);
        }

        public System.Collections.Generic.Dictionary<System.Tuple<short, short>, string> LinkedEngageEnumerate(string authUserName, string password) {
            return base.Channel.LinkedEngageEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.LinkedEngage LinkedEngageRead(string authUserName, string password, short nodeId) {
            return base.Channel.LinkedEngageRead(authUserName, password, nodeId);
        }

        public System.Collections.Generic.List<TelmeVan.API.Objects.ResidentDoor> ResidentDoorEnumerate(string authUsername, string password, System.Nullable<int> pageSize, System.Nullable<int> pageNumber) {
            return base.Channel.ResidentDoorEnumerate(authUsername, password, pageSize, pageNumber);
        }

        public System.Collections.Generic.Dictionary<short, string> IndicatorIconEnumerate(string authUserName, string password) {
            return base.Channel.IndicatorIconEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Indicator_Icon IndicatorIconRead(string authUserName, string password, short nodeId) {
            return base.Channel.IndicatorIconRead(authUserName, password, nodeId);
        }

        public System.Collections.Generic.Dictionary<short, string> IndicatorIconEnumerateFromPointId(string authUserName, string password, short nodeId, short namespaceId) {
            return base.Channel.IndicatorIconEnumerateFromPointId(authUserName, password, nodeId, namespaceId);
        }

        public System.Collections.Generic.Dictionary<short, string> IndicatorIconPointEnumerate(string authUserName, string password, short nodeId) {
            return base.Channel.IndicatorIconPointEnumerate(authUserName, password, nodeId);
        }

        public System.Collections.Generic.Dictionary<short, string> MonitorPointGroupEnumerate(string authUserName, string password) {
            return base.Channel.MonitorPointGroupEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.MonitorPointGroup MonitorPointGroupRead(string authUserName, string password, short monitorPointGroupId) {
            return base.Channel.MonitorPointGroupRead(authUserName, password, monitorPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumMonitorPointsForMpg(string authUserName, string password, short monitorPointGroupId) {
            return base.Channel.EnumMonitorPointsForMpg(authUserName, password, monitorPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumDoorsForMpg(string authUserName, string password, short monitorPointGroupId) {
            return base.Channel.EnumDoorsForMpg(authUserName, password, monitorPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> GlobalAlarmPointEnumerate(string authUserName, string password) {
            return base.Channel.GlobalAlarmPointEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.GlobalAlarmPointGroup GlobalAlarmPointRead(string authUserName, string password, short globalMonitorPointGroupId) {
            return base.Channel.GlobalAlarmPointRead(authUserName, password, globalMonitorPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumMonitorPointsForAlarmPointGroup(string authUserName, string password, short globalMonitorPointGroupId) {
            return base.Channel.EnumMonitorPointsForAlarmPointGroup(authUserName, password, globalMonitorPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumDoorPointsForAlarmPointGroup(string authUserName, string password, short globalMonitorPointGroupId) {
            return base.Channel.EnumDoorPointsForAlarmPointGroup(authUserName, password, globalMonitorPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> GlobalMonitorPointEnumerate(string authUserName, string password) {
            return base.Channel.GlobalMonitorPointEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.GlobalMonitorPointGroup GlobalMonitorPointRead(string authUserName, string password, short globalMonitorPointGroupId) {
            return base.Channel.GlobalMonitorPointRead(authUserName, password, globalMonitorPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumMonitorPointsForGroup(string authUserName, string password, short globalMonitorPointGroupId) {
            return base.Channel.EnumMonitorPointsForGroup(authUserName, password, globalMonitorPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> GlobalControlPointEnumerate(string authUserName, string password) {
            return base.Channel.GlobalControlPointEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.GlobalControlPointGroup GlobalControlPointRead(string authUserName, string password, short globalControlPointId) {
            return base.Channel.GlobalControlPointRead(authUserName, password, globalControlPointId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumControlPointsForGroup(string authUserName, string password, short globalControlPointGroupId) {
            return base.Channel.EnumControlPointsForGroup(authUserName, password, globalControlPointGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> GlobalDoorGroupEnumerate(string authUserName, string password) {
            return base.Channel.GlobalDoorGroupEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.GlobalDoorGroup GlobalDoorGroupRead(string authUserName, string password, short globalDoorGroupId) {
            return base.Channel.GlobalDoorGroupRead(authUserName, password, globalDoorGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumDoorsForGroup(string authUserName, string password, short globalDoorGroupId) {
            return base.Channel.EnumDoorsForGroup(authUserName, password, globalDoorGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> GlobalElevatorGroupEnumerate(string authUserName, string password) {
            return base.Channel.GlobalElevatorGroupEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.GlobalElevatorGroup GlobalElevatorGroupRead(string authUserName, string password, short globalElevatorGroupId) {
            return base.Channel.GlobalElevatorGroupRead(authUserName, password, globalElevatorGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumElevatorsForGroup(string authUserName, string password, short globalElevatorGroupId) {
            return base.Channel.EnumElevatorsForGroup(authUserName, password, globalElevatorGroupId);
        }

        public System.Collections.Generic.Dictionary<short, string> AccessAreaEnumerate(string authUserName, string password) {
            return base.Channel.AccessAreaEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.AccessArea AccessAreaRead(string authUserName, string password, short accessAreaId) {
            return base.Channel.AccessAreaRead(authUserName, password, accessAreaId);
        }

        public System.Collections.Generic.Dictionary<short, string> TimeZoneEnumerate(string authUserName, string password) {
            return base.Channel.TimeZoneEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.TimeZone TimeZoneRead(string authUserName, string password, short timeZoneId) {
            return base.Channel.TimeZoneRead(authUserName, password, timeZoneId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumIntervalsForTimeZone(string authUserName, string password, short timeZoneId) {
            return base.Channel.EnumIntervalsForTimeZone(authUserName, password, timeZoneId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumHolidaysForTimeZone(string authUserName, string password, short timeZoneId) {
            return base.Channel.EnumHolidaysForTimeZone(authUserName, password, timeZoneId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumControllersForTimeZone(string authUserName, string password, short timeZoneId) {
            return base.Channel.EnumControllersForTimeZone(authUserName, password, timeZoneId);
        }

        public TelmeVan.API.Objects.TimeZoneInterval TimeZoneIntervalRead(string authUserName, string password, short timeZoneIntervalId) {
            return base.Channel.TimeZoneIntervalRead(authUserName, password, timeZoneIntervalId);
        }

        public System.Collections.Generic.Dictionary<short, string> EnumHolidaysForTimeZoneInterval(string authUserName, string password, short timeZoneIntervalId) {
            return base.Channel.EnumHolidaysForTimeZoneInterval(authUserName, password, timeZoneIntervalId);
        }

        public System.Collections.Generic.Dictionary<short, string> HolidayEnumerate(string authUserName, string password) {
            return base.Channel.HolidayEnumerate(authUserName, password);
        }

        public TelmeVan.API.Objects.Holiday HolidayRead(string authUserName, string password, short holidayId) {
            return base.Channel.HolidayRead(authUserName, password, holidayId);
        }

        public System.Collections.Generic.List<TelmeVan.API.Objects.AcrMode> AcrModeEnumerate(string authUserName, string password) {
            return base.Channel.AcrModeEnumerate(authUserName, password);
        }

        public System.Collections.Generic.List<TelmeVan.API.Objects.TimeZoneCommand> TimeZoneCommandEnumerate(string authUserName, string password) {
            return base.Channel.TimeZoneCommandEnumerate(authUserName, password);
        }

        public bool StatusRequest_Controller(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_Controller(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_IoBoard(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_IoBoard(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_MonitorPoint(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_MonitorPoint(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_ControlPoint(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_ControlPoint(authUserName, password, namespaceId, nodeId);
        }

        public bool StatusRequest_Door(string authUserName, string password, short namespaceId, short nodeId) {
            return base.Channel.StatusRequest_Door(authUserName, password, namespaceId, nodeId);
        }
    }
}
