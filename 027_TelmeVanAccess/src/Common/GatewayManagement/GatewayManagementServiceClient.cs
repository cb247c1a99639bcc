namespace TelmeVan.Access.Common.GatewayManagement {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class GatewayManagementServiceClient : System.ServiceModel.ClientBase<IGatewayManagementService>, IGatewayManagementService {
        public GatewayManagementServiceClient() {
        }

        public GatewayManagementServiceClient(string endpointConfigurationName) :
            base(endpointConfigurationName) {
        }

        public GatewayManagementServiceClient(string endpointConfigurationName, string remoteAddress) :
            base(endpointConfigurationName, remoteAddress) {
        }

        public GatewayManagementServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
            base(endpointConfigurationName, remoteAddress) {
        }

        public GatewayManagementServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
            base(binding, remoteAddress) {
        }

        public bool ExecuteNewGatewayCredentialsCommand(string gatewayBaseAddress) {
            return base.Channel.ExecuteNewGatewayCredentialsCommand(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ExecuteNewGatewayCredentialsCommandAsync(string gatewayBaseAddress) {
            return base.Channel.ExecuteNewGatewayCredentialsCommandAsync(gatewayBaseAddress);
        }

        public bool ExecuteGatewayInformationCommand(string gatewayBaseAddress) {
            return base.Channel.ExecuteGatewayInformationCommand(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ExecuteGatewayInformationCommandAsync(string gatewayBaseAddress) {
            return base.Channel.ExecuteGatewayInformationCommandAsync(gatewayBaseAddress);
        }

        public bool ExecuteGatewayConfigUpdateCommand(string gatewayBaseAddress, TelmeVan.Sydero.Gateway.GatewayDeviceConfig gatewayConfig) {
            return base.Channel.ExecuteGatewayConfigUpdateCommand(gatewayBaseAddress, gatewayConfig);
        }

        public System.Threading.Tasks.Task<bool> ExecuteGatewayConfigUpdateCommandAsync(string gatewayBaseAddress, TelmeVan.Sydero.Gateway.GatewayDeviceConfig gatewayConfig) {
            return base.Channel.ExecuteGatewayConfigUpdateCommandAsync(gatewayBaseAddress, gatewayConfig);
        }

        public bool ExecuteAllLockControlCommand(string gatewayBaseAddress, string lockControlCommand) {
            return base.Channel.ExecuteAllLockControlCommand(gatewayBaseAddress, lockControlCommand);
        }

        public System.Threading.Tasks.Task<bool> ExecuteAllLockControlCommandAsync(string gatewayBaseAddress, string lockControlCommand) {
            return base.Channel.ExecuteAllLockControlCommandAsync(gatewayBaseAddress, lockControlCommand);
        }

        public bool ExecuteSingleLockControlCommand(string gatewayBaseAddress, string edgeDeviceId, string lockControlCommand, int momentaryUnlockTime) {
            return base.Channel.ExecuteSingleLockControlCommand(gatewayBaseAddress, edgeDeviceId, lockControlCommand, momentaryUnlockTime);
        }

        public System.Threading.Tasks.Task<bool> ExecuteSingleLockControlCommandAsync(string gatewayBaseAddress, string edgeDeviceId, string lockControlCommand, int momentaryUnlockTime) {
            return base.Channel.ExecuteSingleLockControlCommandAsync(gatewayBaseAddress, edgeDeviceId, lockControlCommand, momentaryUnlockTime);
        }

        public bool ExecuteAllLockStatusCommand(string gatewayBaseAddress) {
            return base.Channel.ExecuteAllLockStatusCommand(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ExecuteAllLockStatusCommandAsync(string gatewayBaseAddress) {
            return base.Channel.ExecuteAllLockStatusCommandAsync(gatewayBaseAddress);
        }

        public bool ExecuteEdgeDeviceScanListCommand(string gatewayBaseAddress) {
            return base.Channel.ExecuteEdgeDeviceScanListCommand(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceScanListCommandAsync(string gatewayBaseAddress) {
            return base.Channel.ExecuteEdgeDeviceScanListCommandAsync(gatewayBaseAddress);
        }

        public bool ExecuteEdgeDeviceLinkListCommand(string gatewayBaseAddress) {
            return base.Channel.ExecuteEdgeDeviceLinkListCommand(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceLinkListCommandAsync(string gatewayBaseAddress) {
            return base.Channel.ExecuteEdgeDeviceLinkListCommandAsync(gatewayBaseAddress);
        }

        public bool ExecuteEdgeDeviceLinkAssociationCommand(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceLinkAssociationCommand(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceLinkAssociationCommandAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceLinkAssociationCommandAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool AddEdgeDeviceLinkAssociationCommandToBatch(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.AddEdgeDeviceLinkAssociationCommandToBatch(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> AddEdgeDeviceLinkAssociationCommandToBatchAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.AddEdgeDeviceLinkAssociationCommandToBatchAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool ExecuteEdgeDeviceLinkAssociationBatchCommand(string gatewayBaseAddress) {
            return base.Channel.ExecuteEdgeDeviceLinkAssociationBatchCommand(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceLinkAssociationBatchCommandAsync(string gatewayBaseAddress) {
            return base.Channel.ExecuteEdgeDeviceLinkAssociationBatchCommandAsync(gatewayBaseAddress);
        }

        public bool ExecuteEdgeDeviceLinkDisassociationCommand(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceLinkDisassociationCommand(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceLinkDisassociationCommandAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceLinkDisassociationCommandAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool ExecuteEdgeDeviceDbUpdateCommand(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceDbUpdateCommand(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceDbUpdateCommandAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceDbUpdateCommandAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool ExecuteEdgeDeviceConfigUpdateCommand(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceConfigUpdateCommand(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceConfigUpdateCommandAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceConfigUpdateCommandAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool ExecuteEdgeDeviceInformationCommand(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceInformationCommand(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> ExecuteEdgeDeviceInformationCommandAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.ExecuteEdgeDeviceInformationCommandAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool IsGatewayConnected(string gatewayBaseAddress) {
            return base.Channel.IsGatewayConnected(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> IsGatewayConnectedAsync(string gatewayBaseAddress) {
            return base.Channel.IsGatewayConnectedAsync(gatewayBaseAddress);
        }

        public bool IsGatewayFactoryDefaultReset(string gatewayBaseAddress) {
            return base.Channel.IsGatewayFactoryDefaultReset(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> IsGatewayFactoryDefaultResetAsync(string gatewayBaseAddress) {
            return base.Channel.IsGatewayFactoryDefaultResetAsync(gatewayBaseAddress);
        }

        public string IsGatewayAuthenticated(string gatewayBaseAddress) {
            return base.Channel.IsGatewayAuthenticated(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<string> IsGatewayAuthenticatedAsync(string gatewayBaseAddress) {
            return base.Channel.IsGatewayAuthenticatedAsync(gatewayBaseAddress);
        }

        public bool IsEdgeDeviceConnected(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.IsEdgeDeviceConnected(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> IsEdgeDeviceConnectedAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.IsEdgeDeviceConnectedAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool IsEdgeDeviceLinkRequestSuccessful(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.IsEdgeDeviceLinkRequestSuccessful(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> IsEdgeDeviceLinkRequestSuccessfulAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.IsEdgeDeviceLinkRequestSuccessfulAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool IsEdgeDeviceUnlinkRequestSuccessful(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.IsEdgeDeviceUnlinkRequestSuccessful(gatewayBaseAddress, edgeDeviceId);
        }

        public System.Threading.Tasks.Task<bool> IsEdgeDeviceUnlinkRequestSuccessfulAsync(string gatewayBaseAddress, string edgeDeviceId) {
            return base.Channel.IsEdgeDeviceUnlinkRequestSuccessfulAsync(gatewayBaseAddress, edgeDeviceId);
        }

        public bool IsLinkCommandBatchFinished(string gatewayBaseAddress) {
            return base.Channel.IsLinkCommandBatchFinished(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> IsLinkCommandBatchFinishedAsync(string gatewayBaseAddress) {
            return base.Channel.IsLinkCommandBatchFinishedAsync(gatewayBaseAddress);
        }

        public TelmeVan.Sydero.Gateway.GatewayDeviceInfo GetGatewayInformationRecord(string gatewayBaseAddress) {
            return base.Channel.GetGatewayInformationRecord(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<TelmeVan.Sydero.Gateway.GatewayDeviceInfo> GetGatewayInformationRecordAsync(string gatewayBaseAddress) {
            return base.Channel.GetGatewayInformationRecordAsync(gatewayBaseAddress);
        }

        public string GetGatewayInformationJsonRecord(string gatewayBaseAddress) {
            return base.Channel.GetGatewayInformationJsonRecord(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<string> GetGatewayInformationJsonRecordAsync(string gatewayBaseAddress) {
            return base.Channel.GetGatewayInformationJsonRecordAsync(gatewayBaseAddress);
        }

        public System.Collections.Generic.Dictionary<string, TelmeVan.Sydero.Gateway.GatewayLockStatus> GetAllLockStatusRecords(string gatewayBaseAddress) {
            return base.Channel.GetAllLockStatusRecords(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<System.Collections.Generic.Dictionary<string, TelmeVan.Sydero.Gateway.GatewayLockStatus>> GetAllLockStatusRecordsAsync(string gatewayBaseAddress) {
            return base.Channel.GetAllLockStatusRecordsAsync(gatewayBaseAddress);
        }

        public TelmeVan.Sydero.Gateway.GatewayScanDeviceInfo[] GetAllEdgeDeviceScanListInfoRecords(string gatewayBaseAddress) {
            return base.Channel.GetAllEdgeDeviceScanListInfoRecords(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<TelmeVan.Sydero.Gateway.GatewayScanDeviceInfo[]> GetAllEdgeDeviceScanListInfoRecordsAsync(string gatewayBaseAddress) {
            return base.Channel.GetAllEdgeDeviceScanListInfoRecordsAsync(gatewayBaseAddress);
        }

        public TelmeVan.Sydero.Gateway.EdgeDeviceLinkInfo[] GetAllEdgeDeviceLinkListInfoRecords(string gatewayBaseAddress) {
            return base.Channel.GetAllEdgeDeviceLinkListInfoRecords(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<TelmeVan.Sydero.Gateway.EdgeDeviceLinkInfo[]> GetAllEdgeDeviceLinkListInfoRecordsAsync(string gatewayBaseAddress) {
            return base.Channel.GetAllEdgeDeviceLinkListInfoRecordsAsync(gatewayBaseAddress);
        }

        public bool DeleteGatewayCredentialRecord(string gatewayBaseAddress) {
            return base.Channel.DeleteGatewayCredentialRecord(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> DeleteGatewayCredentialRecordAsync(string gatewayBaseAddress) {
            return base.Channel.DeleteGatewayCredentialRecordAsync(gatewayBaseAddress);
        }

        public bool DeleteAllEdgeDeviceScanListInfoRecords(string gatewayBaseAddress) {
            return base.Channel.DeleteAllEdgeDeviceScanListInfoRecords(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> DeleteAllEdgeDeviceScanListInfoRecordsAsync(string gatewayBaseAddress) {
            return base.Channel.DeleteAllEdgeDeviceScanListInfoRecordsAsync(gatewayBaseAddress);
        }

        public bool ResetGatewayFdrFlag(string gatewayBaseAddress) {
            return base.Channel.ResetGatewayFdrFlag(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ResetGatewayFdrFlagAsync(string gatewayBaseAddress) {
            return base.Channel.ResetGatewayFdrFlagAsync(gatewayBaseAddress);
        }

        public string[] GetUnsuccessfulLinkRequestDeviceIdList(string gatewayBaseAddress) {
            return base.Channel.GetUnsuccessfulLinkRequestDeviceIdList(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<string[]> GetUnsuccessfulLinkRequestDeviceIdListAsync(string gatewayBaseAddress) {
            return base.Channel.GetUnsuccessfulLinkRequestDeviceIdListAsync(gatewayBaseAddress);
        }

        public bool SetGatewayFailedRequestRetryCount(string gatewayBaseAddress, short retryCount) {
            return base.Channel.SetGatewayFailedRequestRetryCount(gatewayBaseAddress, retryCount);
        }

        public System.Threading.Tasks.Task<bool> SetGatewayFailedRequestRetryCountAsync(string gatewayBaseAddress, short retryCount) {
            return base.Channel.SetGatewayFailedRequestRetryCountAsync(gatewayBaseAddress, retryCount);
        }

        public bool ChangeGatewayEndPointAddress(string oldGatewayBaseAddress, string newGatewayBaseAddress) {
            return base.Channel.ChangeGatewayEndPointAddress(oldGatewayBaseAddress, newGatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ChangeGatewayEndPointAddressAsync(string oldGatewayBaseAddress, string newGatewayBaseAddress) {
            return base.Channel.ChangeGatewayEndPointAddressAsync(oldGatewayBaseAddress, newGatewayBaseAddress);
        }

        public bool EnterConfigurationMode(string gatewayBaseAddress) {
            return base.Channel.EnterConfigurationMode(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> EnterConfigurationModeAsync(string gatewayBaseAddress) {
            return base.Channel.EnterConfigurationModeAsync(gatewayBaseAddress);
        }

        public bool ExitConfigurationMode(string gatewayBaseAddress) {
            return base.Channel.ExitConfigurationMode(gatewayBaseAddress);
        }

        public System.Threading.Tasks.Task<bool> ExitConfigurationModeAsync(string gatewayBaseAddress) {
            return base.Channel.ExitConfigurationModeAsync(gatewayBaseAddress);
        }

        public System.Collections.Generic.Dictionary<string, TelmeVan.Sydero.Gateway.EdgeDeviceStateWrapper> GetGatewayEdgeDeviceStates(string[] edgeDeviceIds) {
            return base.Channel.GetGatewayEdgeDeviceStates(edgeDeviceIds);
        }

        public System.Threading.Tasks.Task<System.Collections.Generic.Dictionary<string, TelmeVan.Sydero.Gateway.EdgeDeviceStateWrapper>> GetGatewayEdgeDeviceStatesAsync(string[] edgeDeviceIds) {
            return base.Channel.GetGatewayEdgeDeviceStatesAsync(edgeDeviceIds);
        }

        public bool FirmwareUpgrade(string gatewayBaseAddress, string csvModels) {
            return base.Channel.FirmwareUpgrade(gatewayBaseAddress, csvModels);
        }

        public System.Threading.Tasks.Task<bool> FirmwareUpgradeAsync(string gatewayBaseAddress, string csvModels) {
            return base.Channel.FirmwareUpgradeAsync(gatewayBaseAddress, csvModels);
        }

        public bool SetGatewayPollingEnabled(string gatewayBaseAddress, bool pollingEnabled) {
            return base.Channel.SetGatewayPollingEnabled(gatewayBaseAddress, pollingEnabled);
        }

        public System.Threading.Tasks.Task<bool> SetGatewayPollingEnabledAsync(string gatewayBaseAddress, bool pollingEnabled) {
            return base.Channel.SetGatewayPollingEnabledAsync(gatewayBaseAddress, pollingEnabled);
        }

        public void UpdateTimeOnAllOnlineGateways() {
            base.Channel.UpdateTimeOnAllOnlineGateways();
        }

        public System.Threading.Tasks.Task UpdateTimeOnAllOnlineGatewaysAsync() {
            return base.Channel.UpdateTimeOnAllOnlineGatewaysAsync();
        }
    }
}
