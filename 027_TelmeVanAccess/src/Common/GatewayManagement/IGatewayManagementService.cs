namespace TelmeVan.Access.Common.GatewayManagement {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="GatewayManagement.IGatewayManagementService")]
    public interface IGatewayManagementService {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteNewGatewayCredentialsComma" +
            "nd", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteNewGatewayCredentialsComma" +
            "ndResponse")]
        bool ExecuteNewGatewayCredentialsCommand(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteNewGatewayCredentialsComma" +
            "nd", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteNewGatewayCredentialsComma" +
            "ndResponse")]
        System.Threading.Tasks.Task<bool> ExecuteNewGatewayCredentialsCommandAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteGatewayInformationComma" +
            "nd", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteGatewayInformationComma" +
            "ndResponse")]
        bool ExecuteGatewayInformationCommand(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteGatewayInformationComma" +
            "nd", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteGatewayInformationComma" +
            "ndResponse")]
        System.Threading.Tasks.Task<bool> ExecuteGatewayInformationCommandAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteGatewayConfigUpdateComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteGatewayConfigUpdateComman" +
            "dResponse")]
        bool ExecuteGatewayConfigUpdateCommand(string gatewayBaseAddress, TelmeVan.Sydero.Gateway.GatewayDeviceConfig gatewayConfig);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteGatewayConfigUpdateComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteGatewayConfigUpdateComman" +
            "dResponse")]
        System.Threading.Tasks.Task<bool> ExecuteGatewayConfigUpdateCommandAsync(string gatewayBaseAddress, TelmeVan.Sydero.Gateway.GatewayDeviceConfig gatewayConfig);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteAllLockControlCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteAllLockControlCommandRes" +
            "ponse")]
        bool ExecuteAllLockControlCommand(string gatewayBaseAddress, string lockControlCommand);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteAllLockControlCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteAllLockControlCommandRes" +
            "ponse")]
        System.Threading.Tasks.Task<bool> ExecuteAllLockControlCommandAsync(string gatewayBaseAddress, string lockControlCommand);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteSingleLockControlComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteSingleLockControlComman" +
            "dResponse")]
        bool ExecuteSingleLockControlCommand(string gatewayBaseAddress, string edgeDeviceId, string lockControlCommand, int momentaryUnlockTime);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteSingleLockControlComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteSingleLockControlComman" +
            "dResponse")]
        System.Threading.Tasks.Task<bool> ExecuteSingleLockControlCommandAsync(string gatewayBaseAddress, string edgeDeviceId, string lockControlCommand, int momentaryUnlockTime);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteAllLockStatusCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteAllLockStatusCommandRes" +
            "ponse")]
        bool ExecuteAllLockStatusCommand(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteAllLockStatusCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteAllLockStatusCommandRes" +
            "ponse")]
        System.Threading.Tasks.Task<bool> ExecuteAllLockStatusCommandAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceScanListComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceScanListComman" +
            "dResponse")]
        bool ExecuteEdgeDeviceScanListCommand(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceScanListComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceScanListComman" +
            "dResponse")]
        System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceScanListCommandAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkListComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkListComman" +
            "dResponse")]
        bool ExecuteEdgeDeviceLinkListCommand(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkListComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkListComman" +
            "dResponse")]
        System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceLinkListCommandAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkAssociatio" +
            "nCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkAssociatio" +
            "nCommandResponse")]
        bool ExecuteEdgeDeviceLinkAssociationCommand(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkAssociatio" +
            "nCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkAssociatio" +
            "nCommandResponse")]
        System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceLinkAssociationCommandAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/AddEdgeDeviceLinkAssociationCo" +
            "mmandToBatch", ReplyAction="http://tempuri.org/IGatewayManagementService/AddEdgeDeviceLinkAssociationCo" +
            "mmandToBatchResponse")]
        bool AddEdgeDeviceLinkAssociationCommandToBatch(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/AddEdgeDeviceLinkAssociationCo" +
            "mmandToBatch", ReplyAction="http://tempuri.org/IGatewayManagementService/AddEdgeDeviceLinkAssociationCo" +
            "mmandToBatchResponse")]
        System.Threading.Tasks.Task<bool> AddEdgeDeviceLinkAssociationCommandToBatchAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkAssociatio" +
            "nBatchCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkAssociatio" +
            "nBatchCommandResponse")]
        bool ExecuteEdgeDeviceLinkAssociationBatchCommand(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkAssociatio" +
            "nBatchCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkAssociatio" +
            "nBatchCommandResponse")]
        System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceLinkAssociationBatchCommandAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkDisassoci" +
            "ationCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkDisassoci" +
            "ationCommandResponse")]
        bool ExecuteEdgeDeviceLinkDisassociationCommand(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkDisassoci" +
            "ationCommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceLinkDisassoci" +
            "ationCommandResponse")]
        System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceLinkDisassociationCommandAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceDbUpdateComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceDbUpdateComman" +
            "dResponse")]
        bool ExecuteEdgeDeviceDbUpdateCommand(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceDbUpdateComman" +
            "d", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceDbUpdateComman" +
            "dResponse")]
        System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceDbUpdateCommandAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceConfigUpdateCo" +
            "mmand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceConfigUpdateCo" +
            "mmandResponse")]
        bool ExecuteEdgeDeviceConfigUpdateCommand(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceConfigUpdateCo" +
            "mmand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceConfigUpdateCo" +
            "mmandResponse")]
        System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceConfigUpdateCommandAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceInformationC" +
            "ommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceInformationC" +
            "ommandResponse")]
        bool ExecuteEdgeDeviceInformationCommand(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceInformationC" +
            "ommand", ReplyAction="http://tempuri.org/IGatewayManagementService/ExecuteEdgeDeviceInformationC" +
            "ommandResponse")]
        System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceInformationCommandAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsGatewayConnected", ReplyAction="http://tempuri.org/IGatewayManagementService/IsGatewayConnectedResponse" +
            "")]
        bool IsGatewayConnected(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsGatewayConnected", ReplyAction="http://tempuri.org/IGatewayManagementService/IsGatewayConnectedResponse" +
            "")]
        System.Threading.Tasks.Task<bool> IsGatewayConnectedAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsGatewayFactoryDefaultReset" +
            "", ReplyAction="http://tempuri.org/IGatewayManagementService/IsGatewayFactoryDefaultReset" +
            "Response")]
        bool IsGatewayFactoryDefaultReset(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsGatewayFactoryDefaultReset" +
            "", ReplyAction="http://tempuri.org/IGatewayManagementService/IsGatewayFactoryDefaultReset" +
            "Response")]
        System.Threading.Tasks.Task<bool> IsGatewayFactoryDefaultResetAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsGatewayAuthenticated", ReplyAction="http://tempuri.org/IGatewayManagementService/IsGatewayAuthenticatedResp" +
            "onse")]
        string IsGatewayAuthenticated(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsGatewayAuthenticated", ReplyAction="http://tempuri.org/IGatewayManagementService/IsGatewayAuthenticatedResp" +
            "onse")]
        System.Threading.Tasks.Task<string> IsGatewayAuthenticatedAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceConnected", ReplyAction="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceConnectedRespo" +
            "nse")]
        bool IsEdgeDeviceConnected(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceConnected", ReplyAction="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceConnectedRespo" +
            "nse")]
        System.Threading.Tasks.Task<bool> IsEdgeDeviceConnectedAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceLinkRequestSucce" +
            "ssful", ReplyAction="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceLinkRequestSucce" +
            "ssfulResponse")]
        bool IsEdgeDeviceLinkRequestSuccessful(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceLinkRequestSucce" +
            "ssful", ReplyAction="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceLinkRequestSucce" +
            "ssfulResponse")]
        System.Threading.Tasks.Task<bool> IsEdgeDeviceLinkRequestSuccessfulAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceUnlinkRequestSucc" +
            "essful", ReplyAction="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceUnlinkRequestSucc" +
            "essfulResponse")]
        bool IsEdgeDeviceUnlinkRequestSuccessful(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceUnlinkRequestSucc" +
            "essful", ReplyAction="http://tempuri.org/IGatewayManagementService/IsEdgeDeviceUnlinkRequestSucc" +
            "essfulResponse")]
        System.Threading.Tasks.Task<bool> IsEdgeDeviceUnlinkRequestSuccessfulAsync(string gatewayBaseAddress, string edgeDeviceId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsLinkCommandBatchFinished", ReplyAction="http://tempuri.org/IGatewayManagementService/IsLinkCommandBatchFinished" +
            "Response")]
        bool IsLinkCommandBatchFinished(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/IsLinkCommandBatchFinished", ReplyAction="http://tempuri.org/IGatewayManagementService/IsLinkCommandBatchFinished" +
            "Response")]
        System.Threading.Tasks.Task<bool> IsLinkCommandBatchFinishedAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetGatewayInformationRecord", ReplyAction="http://tempuri.org/IGatewayManagementService/GetGatewayInformationRecord" +
            "Response")]
        TelmeVan.Sydero.Gateway.GatewayDeviceInfo GetGatewayInformationRecord(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetGatewayInformationRecord", ReplyAction="http://tempuri.org/IGatewayManagementService/GetGatewayInformationRecord" +
            "Response")]
        System.Threading.Tasks.Task<TelmeVan.Sydero.Gateway.GatewayDeviceInfo> GetGatewayInformationRecordAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetGatewayInformationJsonReco" +
            "rd", ReplyAction="http://tempuri.org/IGatewayManagementService/GetGatewayInformationJsonRecord" +
            "Response")]
        string GetGatewayInformationJsonRecord(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetGatewayInformationJsonRecord", ReplyAction="http://tempuri.org/IGatewayManagementService/GetGatewayInformationJsonRecord" +
            "Response")]
        System.Threading.Tasks.Task<string> GetGatewayInformationJsonRecordAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetAllLockStatusRecords", ReplyAction="http://tempuri.org/IGatewayManagementService/GetAllLockStatusRecordsRes" +
            "ponse")]
        System.Collections.Generic.Dictionary<string, TelmeVan.Sydero.Gateway.GatewayLockStatus> GetAllLockStatusRecords(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetAllLockStatusRecords", ReplyAction="http://tempuri.org/IGatewayManagementService/GetAllLockStatusRecordsRes" +
            "ponse")]
        System.Threading.Tasks.Task<System.Collections.Generic.Dictionary<string, TelmeVan.Sydero.Gateway.GatewayLockStatus>> GetAllLockStatusRecordsAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetAllEdgeDeviceScanListInfo" +
            "Records", ReplyAction="http://tempuri.org/IGatewayManagementService/GetAllEdgeDeviceScanListInfo" +
            "RecordsResponse")]
        TelmeVan.Sydero.Gateway.GatewayScanDeviceInfo[] GetAllEdgeDeviceScanListInfoRecords(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetAllEdgeDeviceScanListInfo" +
            "Records", ReplyAction="http://tempuri.org/IGatewayManagementService/GetAllEdgeDeviceScanListInfo" +
            "RecordsResponse")]
        System.Threading.Tasks.Task<TelmeVan.Sydero.Gateway.GatewayScanDeviceInfo[]> GetAllEdgeDeviceScanListInfoRecordsAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetAllEdgeDeviceLinkListInfoR" +
            "ecords", ReplyAction="http://tempuri.org/IGatewayManagementService/GetAllEdgeDeviceLinkListInfoR" +
            "ecordsResponse")]
        TelmeVan.Sydero.Gateway.EdgeDeviceLinkInfo[] GetAllEdgeDeviceLinkListInfoRecords(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetAllEdgeDeviceLinkListInfoR" +
            "ecords", ReplyAction="http://tempuri.org/IGatewayManagementService/GetAllEdgeDeviceLinkListInfoR" +
            "ecordsResponse")]
        System.Threading.Tasks.Task<TelmeVan.Sydero.Gateway.EdgeDeviceLinkInfo[]> GetAllEdgeDeviceLinkListInfoRecordsAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/DeleteGatewayCredentialRecord", ReplyAction="http://tempuri.org/IGatewayManagementService/DeleteGatewayCredentialRecord" +
            "Response")]
        bool DeleteGatewayCredentialRecord(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/DeleteGatewayCredentialRecord", ReplyAction="http://tempuri.org/IGatewayManagementService/DeleteGatewayCredentialRecord" +
            "Response")]
        System.Threading.Tasks.Task<bool> DeleteGatewayCredentialRecordAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/DeleteAllEdgeDeviceScanListInfo" +
            "Records", ReplyAction="http://tempuri.org/IGatewayManagementService/DeleteAllEdgeDeviceScanListInfo" +
            "RecordsResponse")]
        bool DeleteAllEdgeDeviceScanListInfoRecords(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/DeleteAllEdgeDeviceScanListInfo" +
            "Records", ReplyAction="http://tempuri.org/IGatewayManagementService/DeleteAllEdgeDeviceScanListInfo" +
            "RecordsResponse")]
        System.Threading.Tasks.Task<bool> DeleteAllEdgeDeviceScanListInfoRecordsAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ResetGatewayFdrFlag", ReplyAction="http://tempuri.org/IGatewayManagementService/ResetGatewayFdrFlagResponse")]
        bool ResetGatewayFdrFlag(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ResetGatewayFdrFlag", ReplyAction="http://tempuri.org/IGatewayManagementService/ResetGatewayFdrFlagResponse")]
        System.Threading.Tasks.Task<bool> ResetGatewayFdrFlagAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetUnsuccessfulLinkRequestDev" +
            "iceIdList", ReplyAction="http://tempuri.org/IGatewayManagementService/GetUnsuccessfulLinkRequestDev" +
            "iceIdListResponse")]
        string[] GetUnsuccessfulLinkRequestDeviceIdList(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetUnsuccessfulLinkRequestDev" +
            "iceIdList", ReplyAction="http://tempuri.org/IGatewayManagementService/GetUnsuccessfulLinkRequestDev" +
            "iceIdListResponse")]
        System.Threading.Tasks.Task<string[]> GetUnsuccessfulLinkRequestDeviceIdListAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/SetGatewayFailedRequestRetryC" +
            "ount", ReplyAction="http://tempuri.org/IGatewayManagementService/SetGatewayFailedRequestRetryC" +
            "ountResponse")]
        bool SetGatewayFailedRequestRetryCount(string gatewayBaseAddress, short retryCount);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/SetGatewayFailedRequestRetryC" +
            "ount", ReplyAction="http://tempuri.org/IGatewayManagementService/SetGatewayFailedRequestRetryC" +
            "ountResponse")]
        System.Threading.Tasks.Task<bool> SetGatewayFailedRequestRetryCountAsync(string gatewayBaseAddress, short retryCount);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ChangeGatewayEndPointAddress" +
            "", ReplyAction="http://tempuri.org/IGatewayManagementService/ChangeGatewayEndPointAddress" +
            "Response")]
        bool ChangeGatewayEndPointAddress(string oldGatewayBaseAddress, string newGatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ChangeGatewayEndPointAddress" +
            "", ReplyAction="http://tempuri.org/IGatewayManagementService/ChangeGatewayEndPointAddress" +
            "Response")]
        System.Threading.Tasks.Task<bool> ChangeGatewayEndPointAddressAsync(string oldGatewayBaseAddress, string newGatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/EnterConfigurationMode", ReplyAction="http://tempuri.org/IGatewayManagementService/EnterConfigurationModeRes" +
            "ponse")]
        bool EnterConfigurationMode(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/EnterConfigurationMode", ReplyAction="http://tempuri.org/IGatewayManagementService/EnterConfigurationModeRes" +
            "ponse")]
        System.Threading.Tasks.Task<bool> EnterConfigurationModeAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExitConfigurationMode", ReplyAction="http://tempuri.org/IGatewayManagementService/ExitConfigurationModeRespo" +
            "nse")]
        bool ExitConfigurationMode(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/ExitConfigurationMode", ReplyAction="http://tempuri.org/IGatewayManagementService/ExitConfigurationModeRespo" +
            "nse")]
        System.Threading.Tasks.Task<bool> ExitConfigurationModeAsync(string gatewayBaseAddress);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetGatewayEdgeDeviceState" +
            "s", ReplyAction="http://tempuri.org/IGatewayManagementService/GetGatewayEdgeDeviceState" +
            "sResponse")]
        System.Collections.Generic.Dictionary<string, TelmeVan.Sydero.Gateway.EdgeDeviceStateWrapper> GetGatewayEdgeDeviceStates(string[] edgeDeviceIds);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/GetGatewayEdgeDeviceState" +
            "s", ReplyAction="http://tempuri.org/IGatewayManagementService/GetGatewayEdgeDeviceState" +
            "sResponse")]
        System.Threading.Tasks.Task<System.Collections.Generic.Dictionary<string, TelmeVan.Sydero.Gateway.EdgeDeviceStateWrapper>> GetGatewayEdgeDeviceStatesAsync(string[] edgeDeviceIds);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/FirmwareUpgrade", ReplyAction="http://tempuri.org/IGatewayManagementService/FirmwareUpgradeRespons" +
            "e")]
        bool FirmwareUpgrade(string gatewayBaseAddress, string csvModels);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/FirmwareUpgrade", ReplyAction="http://tempuri.org/IGatewayManagementService/FirmwareUpgradeRespons" +
            "e")]
        System.Threading.Tasks.Task<bool> FirmwareUpgradeAsync(string gatewayBaseAddress, string csvModels);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/SetGatewayPollingEnabled", ReplyAction="http://tempuri.org/IGatewayManagementService/SetGatewayPollingEnabled" +
            "Response")]
        bool SetGatewayPollingEnabled(string gatewayBaseAddress, bool pollingEnabled);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/SetGatewayPollingEnabled", ReplyAction="http://tempuri.org/IGatewayManagementService/SetGatewayPollingEnabled" +
            "Response")]
        System.Threading.Tasks.Task<bool> SetGatewayPollingEnabledAsync(string gatewayBaseAddress, bool pollingEnabled);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/UpdateTimeOnAllOnlineGateway" +
            "s", ReplyAction="http://tempuri.org/IGatewayManagementService/UpdateTimeOnAllOnlineGateway" +
            "sResponse")]
        void UpdateTimeOnAllOnlineGateways();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IGatewayManagementService/UpdateTimeOnAllOnlineGateway" +
            "s", ReplyAction="http://tempuri.org/IGatewayManagementService/UpdateTimeOnAllOnlineGateway" +
            "sResponse")]
        System.Threading.Tasks.Task UpdateTimeOnAllOnlineGatewaysAsync();
    }
}
