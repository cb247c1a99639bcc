using TelmeVan.API.Enums;
using System;
using System.Collections.Generic;
using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Threading.Tasks;

namespace TelmeVan.APIClient.ActionAPI
{
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class ActionAPIClient : ClientBase<IActionAPI>, IActionAPI
    {

        public ActionAPIClient()
        {
        }

        public ActionAPIClient(string endpointConfigurationName) :
            base(endpointConfigurationName)
        {
        }

        public ActionAPIClient(string endpointConfigurationName, string remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public ActionAPIClient(string endpointConfigurationName, EndpointAddress remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public ActionAPIClient(System.ServiceModel.Channels.Binding binding, EndpointAddress remoteAddress) :
            base(binding, remoteAddress)
        {
        }

        public void ExecuteAction_MonitorPointMask(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, bool maskPoint, string deviceName)
        {
            base.Channel.ExecuteAction_MonitorPointMask(authUserName, password, nameSpaceId, nodeId, maskPoint, deviceName);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_MonitorPointMaskAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, bool maskPoint, string deviceName)
        {
            return base.Channel.ExecuteAction_MonitorPointMaskAsync(authUserName, password, nameSpaceId, nodeId, maskPoint, deviceName);
        }

        public void ExecuteAction_ControlPoint(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, TelmeVan.API.Enums.ControlPointCommand command, int pulseOnTime, int pulseOffTime, int pulseCount, string deviceName)
        {
            base.Channel.ExecuteAction_ControlPoint(authUserName, password, nameSpaceId, nodeId, command, pulseOnTime, pulseOffTime, pulseCount, deviceName);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_ControlPointAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, TelmeVan.API.Enums.ControlPointCommand command, int pulseOnTime, int pulseOffTime, int pulseCount, string deviceName)
        {
            return base.Channel.ExecuteAction_ControlPointAsync(authUserName, password, nameSpaceId, nodeId, command, pulseOnTime, pulseOffTime, pulseCount, deviceName);
        }

        public void ExecuteAction_DoorElevatorMode(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 acrModeID, string deviceName)
        {
            base.Channel.ExecuteAction_DoorElevatorMode(authUserName, password, nameSpaceId, nodeId, acrModeID, deviceName);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_DoorElevatorModeAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 acrModeID, string deviceName)
        {
            return base.Channel.ExecuteAction_DoorElevatorModeAsync(authUserName, password, nameSpaceId, nodeId, acrModeID, deviceName);
        }

        public void ExecuteAction_RackMode(string authUserName, string password, System.Int16 rackNodeId, bool isFront, System.Int16 acrModeID, string deviceName)
        {
            base.Channel.ExecuteAction_RackMode(authUserName, password, rackNodeId, isFront, acrModeID, deviceName);
        }

        public System.Threading.Tasks.Task ExecuteAction_RackModeAsync(string authUserName, string password, System.Int16 rackNodeId, bool isFront, System.Int16 acrModeID, string deviceName)
        {
            return base.Channel.ExecuteAction_RackModeAsync(authUserName, password, rackNodeId, isFront, acrModeID, deviceName);
        }

        public bool IsSingleTwoReaderRack(System.Int16 rackNodeId)
        {
            return base.Channel.IsSingleTwoReaderRack(rackNodeId);
        }

        public System.Threading.Tasks.Task<bool> IsSingleTwoReaderRackAsync(System.Int16 rackNodeId)
        {
            return base.Channel.IsSingleTwoReaderRackAsync(rackNodeId);
        }

        public bool IsHalfRack(short rackNodeId)
        {
            return Channel.IsHalfRack(rackNodeId);
        }

        public Task<bool> IsHalfRackAsync(short rackNodeId)
        {
            return Channel.IsHalfRackAsync(rackNodeId);
        }

        public void ExecuteAction_ForcedOpenMask(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 mask)
        {
            base.Channel.ExecuteAction_ForcedOpenMask(authUserName, password, nameSpaceId, nodeId, mask);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_ForcedOpenMaskAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 mask)
        {
            return base.Channel.ExecuteAction_ForcedOpenMaskAsync(authUserName, password, nameSpaceId, nodeId, mask);
        }

        public void ExecuteAction_HeldOpenMask(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 mask)
        {
            base.Channel.ExecuteAction_HeldOpenMask(authUserName, password, nameSpaceId, nodeId, mask);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_HeldOpenMaskAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 mask)
        {
            return base.Channel.ExecuteAction_HeldOpenMaskAsync(authUserName, password, nameSpaceId, nodeId, mask);
        }

        public void ExecuteAction_MomentaryUnlock(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 floorNumber, System.Int16 strikeTime, System.Int16 heldOpenTime, System.Int16 preAlarmTime, string deviceName)
        {
            base.Channel.ExecuteAction_MomentaryUnlock(authUserName, password, nameSpaceId, nodeId, floorNumber, strikeTime, heldOpenTime, preAlarmTime, deviceName);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_MomentaryUnlockAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 floorNumber, System.Int16 strikeTime, System.Int16 heldOpenTime, System.Int16 preAlarmTime, string deviceName)
        {
            return base.Channel.ExecuteAction_MomentaryUnlockAsync(authUserName, password, nameSpaceId, nodeId, floorNumber, strikeTime, heldOpenTime, preAlarmTime, deviceName);
        }

        public void ExecuteAction_MomentaryUnlockRack(string authUserName, string password, System.Int16 rackNodeId, bool isFront, System.Int16 strikeTime, string deviceName)
        {
            base.Channel.ExecuteAction_MomentaryUnlockRack(authUserName, password, rackNodeId, isFront, strikeTime, deviceName);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_MomentaryUnlockRackAsync(string authUserName, string password, System.Int16 rackNodeId, bool isFront, System.Int16 strikeTime, string deviceName)
        {
            return base.Channel.ExecuteAction_MomentaryUnlockRackAsync(authUserName, password, rackNodeId, isFront, strikeTime, deviceName);
        }

        public void ExecuteAction_TimeZoneControl(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 timeZoneCommandID)
        {
            base.Channel.ExecuteAction_TimeZoneControl(authUserName, password, nameSpaceId, nodeId, timeZoneCommandID);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_TimeZoneControlAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, System.Int16 timeZoneCommandID)
        {
            return base.Channel.ExecuteAction_TimeZoneControlAsync(authUserName, password, nameSpaceId, nodeId, timeZoneCommandID);
        }

        public void ExecuteAction_ReaderLedMode(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, TelmeVan.API.Enums.LedMode ledMode)
        {
            base.Channel.ExecuteAction_ReaderLedMode(authUserName, password, nameSpaceId, nodeId, ledMode);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_ReaderLedModeAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, TelmeVan.API.Enums.LedMode ledMode)
        {
            return base.Channel.ExecuteAction_ReaderLedModeAsync(authUserName, password, nameSpaceId, nodeId, ledMode);
        }

        public void ExecuteAction_ApbFreePass(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, long cardNumber)
        {
            base.Channel.ExecuteAction_ApbFreePass(authUserName, password, nameSpaceId, nodeId, cardNumber);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_ApbFreePassAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, long cardNumber)
        {
            return base.Channel.ExecuteAction_ApbFreePassAsync(authUserName, password, nameSpaceId, nodeId, cardNumber);
        }

        public void ExecuteAction_AccessAreaControl(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, TelmeVan.API.Enums.AreaSetCommand command, int occupancy)
        {
            base.Channel.ExecuteAction_AccessAreaControl(authUserName, password, nameSpaceId, nodeId, command, occupancy);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_AccessAreaControlAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, TelmeVan.API.Enums.AreaSetCommand command, int occupancy)
        {
            return base.Channel.ExecuteAction_AccessAreaControlAsync(authUserName, password, nameSpaceId, nodeId, command, occupancy);
        }

        public void ExecuteAction_ArmDisarmMonitorPointGroup(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, TelmeVan.API.Enums.MonitorPointGroupCommand command, System.Int16 overrideArgument)
        {
            base.Channel.ExecuteAction_ArmDisarmMonitorPointGroup(authUserName, password, nameSpaceId, nodeId, command, overrideArgument);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_ArmDisarmMonitorPointGroupAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId, TelmeVan.API.Enums.MonitorPointGroupCommand command, System.Int16 overrideArgument)
        {
            return base.Channel.ExecuteAction_ArmDisarmMonitorPointGroupAsync(authUserName, password, nameSpaceId, nodeId, command, overrideArgument);
        }

        public void ExecuteAction_MomentaryUnlockAbort(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId)
        {
            base.Channel.ExecuteAction_MomentaryUnlockAbort(authUserName, password, nameSpaceId, nodeId);
        }
        
        public System.Threading.Tasks.Task ExecuteAction_MomentaryUnlockAbortAsync(string authUserName, string password, System.Int16 nameSpaceId, System.Int16 nodeId)
        {
            return base.Channel.ExecuteAction_MomentaryUnlockAbortAsync(authUserName, password, nameSpaceId, nodeId);
        }

        public void SendUserTypeAction(string authUserName, string password, System.Int16 scpNumber, System.Int16 sourceType, System.Int16 sourceNumber, System.Int16 transactionCode, System.Guid userId, string computerName, System.Int16 floorNumber, string reason)
        {
            base.Channel.SendUserTypeAction(authUserName, password, scpNumber, sourceType, sourceNumber, transactionCode, userId, computerName, floorNumber, reason);
        }
        
        public System.Threading.Tasks.Task SendUserTypeActionAsync(string authUserName, string password, System.Int16 scpNumber, System.Int16 sourceType, System.Int16 sourceNumber, System.Int16 transactionCode, System.Guid userId, string computerName, System.Int16 floorNumber, string reason)
        {
            return base.Channel.SendUserTypeActionAsync(authUserName, password, scpNumber, sourceType, sourceNumber, transactionCode, userId, computerName, floorNumber, reason);
        }

        public void ExecuteAction_Lockdown(string authUserName, string password, List<short> buildingIds, string deviceName)
        {
            Channel.ExecuteAction_Lockdown(authUserName, password, buildingIds, deviceName);
        }

        public Task ExecuteAction_LockdownAsync(string authUserName, string password, List<short> buildingIds, string deviceName)
        {
            return Channel.ExecuteAction_LockdownAsync(authUserName, password, buildingIds, deviceName);
        }

        public void ExecuteAction_Clear(string authUserName, string password, List<short> buildingIds, string deviceName)
        {
            Channel.ExecuteAction_Clear(authUserName, password, buildingIds, deviceName);
        }

        public Task ExecuteAction_ClearAsync(string authUserName, string password, List<short> buildingIds, string deviceName)
        {
            return Channel.ExecuteAction_ClearAsync(authUserName, password, buildingIds, deviceName);
        }

        public void ExecuteAction_Lockout(string authUserName, string password, List<short> buildingIds, string deviceName)
        {
            Channel.ExecuteAction_Lockout(authUserName, password, buildingIds, deviceName);
        }

        public Task ExecuteAction_LockoutAsync(string authUserName, string password, List<short> buildingIds, string deviceName)
        {
            return Channel.ExecuteAction_LockoutAsync(authUserName, password, buildingIds, deviceName);
        }

        public void ExecuteAction_AuxMomentaryUnlock(string authUserName, string password, short nodeId, short strikeTime, string deviceName)
        {
            Channel.ExecuteAction_AuxMomentaryUnlock(authUserName, password, nodeId, strikeTime, deviceName);
        }

        public Task ExecuteAction_AuxMomentaryUnlockAsync(string authUserName, string password, short nodeId, short strikeTime, string deviceName)
        {
            return Channel.ExecuteAction_AuxMomentaryUnlockAsync(authUserName, password, nodeId, strikeTime, deviceName);
        }

        public void ExecuteAction_AuxUnlock(string authUserName, string password, short nodeId, string deviceName)
        {
            Channel.ExecuteAction_AuxUnlock(authUserName, password, nodeId, deviceName);
        }

        public Task ExecuteAction_AuxUnlockAsync(string authUserName, string password, short nodeId, string deviceName)
        {
            return Channel.ExecuteAction_AuxUnlockAsync(authUserName, password, nodeId, deviceName);
        }

        public void ExecuteAction_AuxLock(string authUserName, string password, short nodeId, string deviceName)
        {
            Channel.ExecuteAction_AuxLock(authUserName, password, nodeId, deviceName);
        }

        public Task ExecuteAction_AuxLockAsync(string authUserName, string password, short nodeId, string deviceName)
        {
            return Channel.ExecuteAction_AuxLockAsync(authUserName, password, nodeId, deviceName);
        }
    }
}
