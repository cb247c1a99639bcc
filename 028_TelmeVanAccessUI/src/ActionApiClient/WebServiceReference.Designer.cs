namespace TelmeVan.AccessUI.ActionApiClient {
    using System.Runtime.Serialization;
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AreaSetCommand", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.API.Enums")]
    public enum AreaSetCommand : short {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Disable = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Enable = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SetOccupancy = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SetSpecialOccupancy = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ClearOccupancy = 5,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        DisableMultiOccupanceRules = 6,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        EnableStandardMultiOccupancy = 7,
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ControlPointCommand", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.API.Enums")]
    public enum ControlPointCommand : short {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Off = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        On = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SinglePulse = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RepeatingPulse = 4,
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="LedMode", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.API.Enums")]
    public enum LedMode : short {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        LedMode0 = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        LedMode1 = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        LedMode2 = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        LedMode3 = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Unspecified = 4,
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="ActionApiClient.IActionAPI")]
    public interface IActionAPI {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_MonitorPointMask", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_MonitorPointMaskResponse")]
        void ExecuteAction_MonitorPointMask(string authUserName, string password, short nameSpaceId, short nodeId, bool maskPoint, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_MonitorPointMask", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_MonitorPointMaskResponse")]
        System.Threading.Tasks.Task ExecuteAction_MonitorPointMaskAsync(string authUserName, string password, short nameSpaceId, short nodeId, bool maskPoint, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ControlPoint", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ControlPointResponse")]
        void ExecuteAction_ControlPoint(string authUserName, string password, short nameSpaceId, short nodeId, TelmeVan.AccessUI.ActionApiClient.ControlPointCommand command, int pulseOnTime, int pulseOffTime, int pulseCount, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ControlPoint", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ControlPointResponse")]
        System.Threading.Tasks.Task ExecuteAction_ControlPointAsync(string authUserName, string password, short nameSpaceId, short nodeId, TelmeVan.AccessUI.ActionApiClient.ControlPointCommand command, int pulseOnTime, int pulseOffTime, int pulseCount, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_DoorElevatorMode", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_DoorElevatorModeResponse")]
        void ExecuteAction_DoorElevatorMode(string authUserName, string password, short nameSpaceId, short nodeId, short acrModeID, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_DoorElevatorMode", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_DoorElevatorModeResponse")]
        System.Threading.Tasks.Task ExecuteAction_DoorElevatorModeAsync(string authUserName, string password, short nameSpaceId, short nodeId, short acrModeID, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_RackMode", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_RackModeResponse")]
        void ExecuteAction_RackMode(string authUserName, string password, short rackNodeId, bool isFront, short acrModeID, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_RackMode", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_RackModeResponse")]
        System.Threading.Tasks.Task ExecuteAction_RackModeAsync(string authUserName, string password, short rackNodeId, bool isFront, short acrModeID, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/IsSingleTwoReaderRack", ReplyAction="http://tempuri.org/IActionAPI/IsSingleTwoReaderRackResponse")]
        bool IsSingleTwoReaderRack(short rackNodeId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/IsSingleTwoReaderRack", ReplyAction="http://tempuri.org/IActionAPI/IsSingleTwoReaderRackResponse")]
        System.Threading.Tasks.Task<bool> IsSingleTwoReaderRackAsync(short rackNodeId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/IsHalfRack", ReplyAction="http://tempuri.org/IActionAPI/IsHalfRackResponse")]
        bool IsHalfRack(short rackNodeId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/IsHalfRack", ReplyAction="http://tempuri.org/IActionAPI/IsHalfRackResponse")]
        System.Threading.Tasks.Task<bool> IsHalfRackAsync(short rackNodeId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ForcedOpenMask", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ForcedOpenMaskResponse")]
        void ExecuteAction_ForcedOpenMask(string authUserName, string password, short nameSpaceId, short nodeId, short mask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ForcedOpenMask", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ForcedOpenMaskResponse")]
        System.Threading.Tasks.Task ExecuteAction_ForcedOpenMaskAsync(string authUserName, string password, short nameSpaceId, short nodeId, short mask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_HeldOpenMask", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_HeldOpenMaskResponse")]
        void ExecuteAction_HeldOpenMask(string authUserName, string password, short nameSpaceId, short nodeId, short mask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_HeldOpenMask", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_HeldOpenMaskResponse")]
        System.Threading.Tasks.Task ExecuteAction_HeldOpenMaskAsync(string authUserName, string password, short nameSpaceId, short nodeId, short mask);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlock", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockResponse")]
        void ExecuteAction_MomentaryUnlock(string authUserName, string password, short nameSpaceId, short nodeId, short floorNumber, short strikeTime, short heldOpenTime, short preAlarmTime, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlock", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockResponse")]
        System.Threading.Tasks.Task ExecuteAction_MomentaryUnlockAsync(string authUserName, string password, short nameSpaceId, short nodeId, short floorNumber, short strikeTime, short heldOpenTime, short preAlarmTime, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockRack", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockRackResponse")]
        void ExecuteAction_MomentaryUnlockRack(string authUserName, string password, short rackNodeId, bool isFront, short strikeTime, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockRack", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockRackResponse")]
        System.Threading.Tasks.Task ExecuteAction_MomentaryUnlockRackAsync(string authUserName, string password, short rackNodeId, bool isFront, short strikeTime, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_TimeZoneControl", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_TimeZoneControlResponse")]
        void ExecuteAction_TimeZoneControl(string authUserName, string password, short nameSpaceId, short nodeId, short timeZoneCommandID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_TimeZoneControl", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_TimeZoneControlResponse")]
        System.Threading.Tasks.Task ExecuteAction_TimeZoneControlAsync(string authUserName, string password, short nameSpaceId, short nodeId, short timeZoneCommandID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ReaderLedMode", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ReaderLedModeResponse")]
        void ExecuteAction_ReaderLedMode(string authUserName, string password, short nameSpaceId, short nodeId, TelmeVan.AccessUI.ActionApiClient.LedMode ledMode);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ReaderLedMode", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ReaderLedModeResponse")]
        System.Threading.Tasks.Task ExecuteAction_ReaderLedModeAsync(string authUserName, string password, short nameSpaceId, short nodeId, TelmeVan.AccessUI.ActionApiClient.LedMode ledMode);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ApbFreePass", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ApbFreePassResponse")]
        void ExecuteAction_ApbFreePass(string authUserName, string password, short nameSpaceId, short nodeId, long cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ApbFreePass", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ApbFreePassResponse")]
        System.Threading.Tasks.Task ExecuteAction_ApbFreePassAsync(string authUserName, string password, short nameSpaceId, short nodeId, long cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_AccessAreaControl", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_AccessAreaControlResponse")]
        void ExecuteAction_AccessAreaControl(string authUserName, string password, short nameSpaceId, short nodeId, TelmeVan.AccessUI.ActionApiClient.AreaSetCommand command, int occupancy);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_AccessAreaControl", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_AccessAreaControlResponse")]
        System.Threading.Tasks.Task ExecuteAction_AccessAreaControlAsync(string authUserName, string password, short nameSpaceId, short nodeId, TelmeVan.AccessUI.ActionApiClient.AreaSetCommand command, int occupancy);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ArmDisarmMonitorPointGroup", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ArmDisarmMonitorPointGroupResponse")]
        void ExecuteAction_ArmDisarmMonitorPointGroup(string authUserName, string password, short nameSpaceId, short nodeId, MonitorPointGroupCommand command, short overrideArgument);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_ArmDisarmMonitorPointGroup", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ArmDisarmMonitorPointGroupResponse")]
        System.Threading.Tasks.Task ExecuteAction_ArmDisarmMonitorPointGroupAsync(string authUserName, string password, short nameSpaceId, short nodeId, MonitorPointGroupCommand command, short overrideArgument);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockAbort", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockAbortResponse")]
        void ExecuteAction_MomentaryUnlockAbort(string authUserName, string password, short nameSpaceId, short nodeId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockAbort", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockAbortResponse")]
        System.Threading.Tasks.Task ExecuteAction_MomentaryUnlockAbortAsync(string authUserName, string password, short nameSpaceId, short nodeId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/SendUserTypeAction", ReplyAction="http://tempuri.org/IActionAPI/SendUserTypeActionResponse")]
        void SendUserTypeAction(string authUserName, string password, short scpNumber, short sourceType, short sourceNumber, short transactionCode, System.Guid userId, string computerName, short floorNumber, string reason);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/SendUserTypeAction", ReplyAction="http://tempuri.org/IActionAPI/SendUserTypeActionResponse")]
        System.Threading.Tasks.Task SendUserTypeActionAsync(string authUserName, string password, short scpNumber, short sourceType, short sourceNumber, short transactionCode, System.Guid userId, string computerName, short floorNumber, string reason);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_Lockdown", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_LockdownResponse")]
        void ExecuteAction_Lockdown(string authUserName, string password, short[] buildingIds, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_Lockdown", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_LockdownResponse")]
        System.Threading.Tasks.Task ExecuteAction_LockdownAsync(string authUserName, string password, short[] buildingIds, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_Clear", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ClearResponse")]
        void ExecuteAction_Clear(string authUserName, string password, short[] buildingIds, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_Clear", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_ClearResponse")]
        System.Threading.Tasks.Task ExecuteAction_ClearAsync(string authUserName, string password, short[] buildingIds, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_Lockout", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_LockoutResponse")]
        void ExecuteAction_Lockout(string authUserName, string password, short[] buildingIds, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_Lockout", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_LockoutResponse")]
        System.Threading.Tasks.Task ExecuteAction_LockoutAsync(string authUserName, string password, short[] buildingIds, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_AuxMomentaryUnlock", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_AuxMomentaryUnlockResponse")]
        void ExecuteAction_AuxMomentaryUnlock(string authUserName, string password, short nodeId, short strikeTime, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_AuxMomentaryUnlock", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_AuxMomentaryUnlockResponse")]
        System.Threading.Tasks.Task ExecuteAction_AuxMomentaryUnlockAsync(string authUserName, string password, short nodeId, short strikeTime, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_AuxUnlock", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_AuxUnlockResponse")]
        void ExecuteAction_AuxUnlock(string authUserName, string password, short nodeId, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_AuxUnlock", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_AuxUnlockResponse")]
        System.Threading.Tasks.Task ExecuteAction_AuxUnlockAsync(string authUserName, string password, short nodeId, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_AuxLock", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_AuxLockResponse")]
        void ExecuteAction_AuxLock(string authUserName, string password, short nodeId, string deviceName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IActionAPI/ExecuteAction_AuxLock", ReplyAction="http://tempuri.org/IActionAPI/ExecuteAction_AuxLockResponse")]
        System.Threading.Tasks.Task ExecuteAction_AuxLockAsync(string authUserName, string password, short nodeId, string deviceName);
    }
}
