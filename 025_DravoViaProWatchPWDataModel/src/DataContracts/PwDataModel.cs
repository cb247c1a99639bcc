using System;
using System.Linq;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    /// <summary>
    /// Alarm state. Members have no Value, so the member name, such as "UNACK", is sent. Renaming a
    /// member changes the contract.
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwAlarmState
    {
        [EnumMember]
        UNACK = 0,
        [EnumMember]
        ACK = 1,
        [EnumMember]
        WAIT = 2,
        [EnumMember]
        CLEAR = 3,
        // Names used by PWCommon; without EnumMember they stay off the wire.
        pwReceive = UNACK,
        pwAck = ACK,
        pwStillUnackWait = WAIT,
        pwClear = CLEAR
    }

    /// <summary>
    /// Device state as sent to clients. The EnumMember Value strings are what goes on the wire, so
    /// renaming a member in C# is harmless, but changing a Value string breaks clients.
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwDeviceStatus
    {
        [EnumMember(Value = "Fault")]
        FAULT = 0,
        [EnumMember(Value = "Unlocked")]
        UNLOCKED = 1,
        [EnumMember(Value = "Locked")]
        LOCKED = 2,
        /// <summary>
        /// Wire text is "Secure Mode", with a space, which differs from the member name.
        /// </summary>
        [EnumMember(Value = "Secure Mode")]
        SECUREMODE = 3,
        [EnumMember(Value = "Disabled")]
        DISABLED = 4
    }

    /// <summary>
    /// Event kind codes. The member name goes on the wire, and the number is what gets stored and
    /// compared, so neither may change. Codes are sparse and grouped by hundreds: 100s log device,
    /// 200s panel, 300s subpanel, 400s to 600s access, 900s inputs, 950 outputs.
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwEventMessageType
    {
        [EnumMember]
        None = 0,

        /************************* Server Messages ***************************************/

        // Event log threshold limit
        [EnumMember]
        EVLOG_THRESHOLD_LIMIT = 1,

        // Database updated: Row was added into an existing table.
        [EnumMember]
        DATABASE_ADD = 2,

        // Database updated: An existing row was updated in an existing table.
        [EnumMember]
        DATABASE_UPDATE = 3,

        // Database updated: An existing row was deleted from an existing table.
        [EnumMember]
        DATABASE_DELETE = 4,

        /// Database updated: A database query of a specific system object was performed.
        [EnumMember]
        DATABASE_QUERY = 5,

        /// <summary>
        /// Nineteen is outside the 1 to 5 server block, and nothing in between is defined.
        /// </summary>
        [EnumMember]
        PROCEDURE_ISSUED = 19,

        /************************* DTU Messages ***************************************/

        // DTU activity message
        [EnumMember]
        DTU_MESSAGE = 43,

        /************************* PIV Messages ***************************************/

        // PIV PAM message
        [EnumMember]
        PIVClassPAMMessage = 44,

        // Smart cert certificate activation
        [EnumMember]
        PIVClassCertMgrActivated = 45,

        // Smart cert certificate revocation
        [EnumMember]
        PIVClassCertMgrRevoked = 46,

        // Smart cert certificate error
        [EnumMember]
        PIVClassCertMgrError = 47,

        // Smart card certificate validation passed
        [EnumMember]
        PIVClassValidationPassed = 48,

        // Smart card certificate validation failed
        [EnumMember]
        PIVClassValidationFailed = 49,

        // PIV Biometric and Contactless events
        [EnumMember]
        PIVClassReaderMessage = 655,

        // Download request
        [EnumMember]
        DOWNLOAD_REQUEST = 50,

        /*************************************** LogDevice Messages *******************************************/

        // Communications break
        [EnumMember]
        CHANNEL_COMM_BREAK = 100,

        // Communication session started
        [EnumMember]
        CHANNEL_STARTED = 105,

        // Communication started
        [EnumMember]
        CHANNEL_SUCCESSFULL = 106,

        // Unsuccessful attempt to start communications
        [EnumMember]
        CHANNEL_FAILED = 107,

        // Signon successful
        [EnumMember]
        CHANNEL_SIGNON_SUCCESS = 109,

        // Unsuccessful sign on attempt
        [EnumMember]
        CHANNEL_SIGNON_FAILED = 110,

        // Communication session has ended
        [EnumMember]
        CHANNEL_DISCONNECT_COMPLETE = 114,

        /**************************************** Panel Messages ***********************************************/

        // AC power failure
        [EnumMember]
        PANEL_POWER_LOSS = 200,

        // Panel tamper
        [EnumMember]
        PANEL_TAMPER = 202,

        // Panel offline
        [EnumMember]
        PANEL_OFFLINE = 203,

        // Panel restart
        [EnumMember]
        PANEL_RESTART = 204,

        // Local panel access
        [EnumMember]
        PANEL_LOCAL_ACCESS = 205, // Smart Panel

        // Event buffer full
        [EnumMember]
        PANEL_BUFFER_FULL = 212, // Smart panel

        /*********************************** Subpanel Messages ************************************************/

        // AC power failure
        [EnumMember]
        SUBPANEL_POWER_LOSS = 300,

        // Battery low
        [EnumMember]
        SUBPANEL_BATTERY_LOW = 301,

        // Subpanel tamper
        [EnumMember]
        SUBPANEL_TAMPER_ALARM = 302,

        // Subpanel offline
        [EnumMember]
        SUBPANEL_OFFLINE = 303,

        // Subpanel communications disabled
        [EnumMember]
        SUBPANEL_COMMS_DISABLED = 304,

        // Invalid subpanel ID
        [EnumMember]
        SUBPANEL_INVALID_ID = 305,

        // CMD_LONG error on subpanel
        [EnumMember]
        SUBPANEL_CMD_LONG = 306,

        /***************************************************** Access events *********************************/

        // Unknown Card
        [EnumMember]
        UNKNOWN_CARD = 400,

        // Void Card
        [EnumMember]
        VOID_CARD = 401,

        // Expired Card
        [EnumMember]
        EXPIRED_CARD = 402,

        // Card Trace
        [EnumMember]
        CARD_TRACE = 403,

        // ACCESS DENIED BY HOST
        [EnumMember]
        HOST_DENY = 404,

        // Restricted reader
        [EnumMember]
        RESTRICT_READER = 405,

        // Lost Card Attempt
        [EnumMember]
        LOSTCARD_ATTEMPT = 406,

        // Stolen Card Attempt
        [EnumMember]
        STOLEN_ATTEMPT = 407,

        // Unaccounted Card Attempt
        [EnumMember]
        UNACCT_ATTEMPT = 408,

        // Deactivated Card Attempt
        [EnumMember]
        DEACT_ATTEMPT = 409,

        // Terminated Card Attempt
        [EnumMember]
        TERMINATED_ATTEMPT = 410,        

        // Invalid card Timezone
        [EnumMember]
        INVALID_CARD_TIMEZONE = 411,    

        // Invalid reader Timezone
        [EnumMember]
        INVALID_READER_TIMEZONE = 412,      

        // Invalid pin
        [EnumMember]
        INVALID_PIN = 413,

        // Invalid facility code
        [EnumMember]
        INVALID_FACILITY_CODE = 414,

        // Invalid issue
        [EnumMember]
        INVALID_ISSUE = 415,

        // Invalid TO
        [EnumMember]
        INVALID_TO = 416,

        // Invalid Inxit
        [EnumMember]
        INVALID_INXIT = 417,

        // Invalid threat level
        [EnumMember]
        INVALID_THREAT = 418,

        // Anti Pass Back Violation
        [EnumMember]
        ANTIPASSBACK_VIOLATION = 419,

        // Reader is locked out (use limit exceeded)
        [EnumMember]
        RDR_LOCKED_ATTEMPT = 423,

        // Second Card Missing for Two Card 
        [EnumMember]
        RDR_SECOND_CARD_MISSING = 426,

        // Card use count exceeded
        [EnumMember]
        RDR_USE_LIMIT = 429,

        // Exit Granted
        [EnumMember]
        RDR_EXIT_GRANTED = 435,

        // Exit Denied
        [EnumMember]
        RDR_EXIT_DENIED = 436,

        // Reader comm failure
        [EnumMember]
        RDR_COMM_FAIL = 448,

        // Denied by host verification
        [EnumMember]
        HOST_DENY_VERIFICATION = 451,

        // Smart Panel Local Access Events

        // Access granted locally
        [EnumMember]
        LOCAL_GRANT = 500,

        // Access granted by host
        [EnumMember]
        HOST_GRANT = 501,

        /// <summary>
        /// Code 502, between host grant and timed override enable.
        /// </summary>
        [EnumMember]
        EXEC_PRIV = 502,

        // Timed override enable
        [EnumMember]
        RDR_TIMEDOVERRIDE_ENABLED = 503,

        // Timed override disable
        [EnumMember]
        RDR_TIMEDOVERRIDE_DISABLED = 504,

        // Timed override expired
        [EnumMember]
        RDR_TIMEDOVERRIDE_EXPIRED = 507,

        // Reader is unlocked - Access Attempt
        [EnumMember]
        RDR_UNLOCKED_ATTEMPT = 508,

        // Soft anti-passback violation - not used
        [EnumMember]
        SOFT_ANTIPASSBACK_VIOLATION_NOT_USED = 512,

        // Soft anti-passback violation
        [EnumMember]
        SOFT_ANTIPASSBACK_VIOLATION = 513,

        // Duress alert
        [EnumMember]
        LOCAL_GRANT_DURESS_USED = 514,

        /// <summary>
        /// Code 515. The code following this one is 517, so 516 is not defined.
        /// </summary>
        [EnumMember]
        LOCAL_GRANT_DOOR_NOT_USED = 515,

        // Access granted by host
        [EnumMember]
        HOST_GRANT_VERIFICATION = 517,

        /// <summary>
        /// Codes 518 and 519 follow the pattern of the local and host grant pair at 500 and 501.
        /// </summary>
        [EnumMember]
        LOCAL_GRANT_IN_PROGRESS = 518,

        [EnumMember]
        HOST_GRANT_IN_PROGRESS = 519,

        // Access denied - Reader is disabled
        [EnumMember]
        RDR_DISABLED = 600,

        // Access denied - Reader is unlocked
        [EnumMember]
        RDR_UNLOCKED = 601,

        // Access attempt while reader is locked
        [EnumMember]
        RDR_LOCKED = 602,

        /// <summary>
        /// Code 613. It does not sit next to the host grant codes in the 500s.
        /// </summary>
        [EnumMember]
        HOST_GRANT_USED = 613,

        /**************************************************** Input Device / Monitor Point Messages ********************************/

        // alarm
        [EnumMember]
        INPUT_ALARM = 900,

        // shorted
        [EnumMember]
        INPUT_SHORT = 901,

        // open
        [EnumMember]
        INPUT_OPEN = 902,

        // held past shunt
        [EnumMember]
        INPUT_HELD_PAST_SHUNT = 903,

        // trouble
        [EnumMember]
        INPUT_TROUBLE = 904,

        // masked by entry delay
        [EnumMember]
        INPUT_MASKED_ENTRY_DELAY = 905,

        // masked by exit delay
        [EnumMember]
        INPUT_MASKED_EXIT_DELAY = 906,

        // fault
        [EnumMember]
        INPUT_FAULT = 907,
        
        // Status Unknown
        [EnumMember]
        INPUT_STATUS_UNKNOWN = 908,

        // Disconnected
        [EnumMember]
        INPUT_DISCONNECTED = 910,

        /// <summary>
        /// Code 911. Code 909 is skipped.
        /// </summary>
        [EnumMember]
        MONITOR_INPUT_ALARM = 911,

        /**************************************************** Output / Alarm Relay Messages ********************************/

        // Active
        [EnumMember]
        OUTPUT_ACTIVE = 950,


        /********** Return back to normal events ***********/

        // The normal state returns for possible return to normal condition events

        // AC power failure
        [EnumMember]
        RTN_PANEL_POWER_LOSS = 10200,

        // Panel tamper
        [EnumMember]
        RTN_PANEL_TAMPER = 10202,

        // Panel offline
        [EnumMember]
        RTN_PANEL_OFFLINE = 10203,

        // Local panel access
        [EnumMember]
        RTN_PANEL_LOCAL_ACCESS = 10205,

        // Battery low
        [EnumMember]
        RTN_SUBPANEL_BATTERY_LOW = 10301,

        // Reader comm failure
        [EnumMember]
        RTN_RDR_COMM_FAIL = 10448,

        // alarm
        [EnumMember]
        RTN_INPUT_ALARM = 10900,

        // shorted
        [EnumMember]
        RTN_INPUT_SHORT = 10901,

        // open
        [EnumMember]
        RTN_INPUT_OPEN = 10902,

        // held past shunt
        [EnumMember]
        RTN_INPUT_HELD_PAST_SHUNT = 10903,

        // trouble
        [EnumMember]
        RTN_INPUT_TROUBLE = 10904,

        // fault
        [EnumMember]
        RTN_INPUT_FAULT = 10907,

        // Active
        [EnumMember]
        RTN_OUTPUT_ACTIVE = 10950

    }

    /// <summary>
    /// Field a badge search can filter on. Values 0 to 15 cover badge fields, then card fields,
    /// then the audit date. Members are sent by name, and the numbers may be stored, so append new
    /// fields rather than renumbering.
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwFilterBadgeField
    {

        [EnumMember]
        BadgeLastName = 0,
        [EnumMember]
        BadgeFirstName = 1,
        [EnumMember]
        BadgeMiddleInit = 2,
        [EnumMember]
        BadgeIssueDate = 3,
        [EnumMember]
        BadgeExpireDate = 4,
        [EnumMember]
        BadgeTypeID = 5,
        [EnumMember]
        BadgeTypeDesc = 6,
        [EnumMember]
        BadgeStatusID = 7,
        [EnumMember]
        BadgeStatusDesc = 8,
        /// <summary>
        /// BadgeCustom is a single member, so it alone does not say which custom field is meant.
        /// </summary>
        [EnumMember]
        BadgeCustom = 9,
        [EnumMember]
        CardIssueDate = 10,
        [EnumMember]
        CardExpireDate = 11,
        [EnumMember]
        CardStatus = 12,
        [EnumMember]
        CardCompanyID = 13,
        [EnumMember]
        CardCompanyDesc = 14,
        [EnumMember]
        LastAuditDate = 15
    }
}
