namespace TorviTra.Enums
{
    public enum ResultCode
    {
        /// <summary>
        /// Action established without any errors
        /// .NET version == SKCL_SUCCESS
        /// </summary>
        ResultCode_Success = 0,
        /// <summary>
        /// Entire request failed by a reason not specified above
        /// </summary>
        ResultCode_GeneralError = 1,

        /// <summary>
        /// Parse failed for the entire request
        /// </summary>
        ResultCode_XmlParseError = 2,

        /// <summary>
        /// Request handler whose method=system_execute cannot find a matched
        /// executable file or shell script for the requested name
        /// </summary>
        ResultCode_ScriptNotFound = 3,

        /// <summary>
        /// Request handler whose method=system_execute tries to read matched
        /// executable file or shell script for the requested name but fails
        /// </summary>
        ResultCode_ScriptReadFail = 4,

        /// <summary>
        /// Arguments are not enough to run a matched executable file or shell script
        /// </summary>
        ResultCode_ScriptInvalidArgument = 5,

        /// <summary>
        /// That detected to fail while calling executable file or shell script file
        /// </summary>
        ResultCode_ScriptExecuteFail = 6,

        /// <summary>
        /// That detected thread error
        /// </summary>
        ResultCode_ThreadError = 7,

        /// <summary>
        /// Call socket( ), socketpair( ), and accept( ) Linux operator failed by
        /// detected reason in SKC∙Manager
        /// </summary>
        ResultCode_SocketCreateFail = 8,

        /// <summary>
        /// Call bind( ), listen( ), and accept( ) Linux operator failed by
        /// detected reason in SKC∙Manager
        /// </summary>
        ResultCode_SocketConnectFail = 9,

        /// <summary>
        /// That detected to fail during sending data
        /// </summary>
        ResultCode_SocketSendFail = 10,

        /// <summary>
        /// That detected to fail during receving data
        /// </summary>
        ResultCode_SocketRecvFail = 11,

        /// <summary>
        /// Call shutdown( ) and close( ) Linux operator failed by detected reason
        /// in SKC∙Manager
        /// </summary>
        ResultCode_SocketCloseFail = 12,

        /// <summary>
        /// Encoder index is undefined or time to check based on encoder index
        /// exceeds the max allowed value.
        /// </summary>
        ResultCode_EncoderIndexInvalid = 13,

        /// <summary>
        /// Capacity of system is not enough to respond any more requests
        /// </summary>
        ResultCode_ResourceExhausted = 14,

        // *************************************
        //      Request parameters Error.
        // *************************************

        /// <summary>
        /// Request failed because of request parameter invalid value
        /// therefore it must specify the parameter name of request
        /// </summary>
        ResultCode_InvalidArgument = 101,

        /// <summary>
        /// Request failed because of request parameter value's type or
        /// value's content is invalid. It must specify the parameter failed.
        /// </summary>
        ResultCode_InvalidData = 102,

        /// <summary>
        /// The requested method not exists.
        /// </summary>
        ResultCode_CommandUnknown = 103,

        /// <summary>
        /// The requested method or property of method is unsupported by server
        /// </summary>
        ResultCode_NotImplemented = 104,

        /// <summary>
        /// The requested property of method is readonly
        /// </summary>
        ResultCode_PropertyReadonly = 105,

        /// <summary>
        /// The requested XML has no permission
        /// </summary>
        ResultCode_AccessDenied = 106,

        /// <summary>
        /// The requested XML's structure is invalid
        /// </summary>
        ResultCode_CommandParseFail = 107,


        ResultCode_PropertyNotWritable = 108,
        ResultCode_ResourceNotFound = 109,

        /// <summary>
        /// The requested resource isn’t configured.
        /// For example, the recording server is not set
        /// </summary>
        ResultCode_ResourceNotConfigured = 110,

        /// <summary>
        /// Entire request failed by a reason not specified above
        /// </summary>
        ResultCode_Failure = 111,

        /// <summary>
        /// The same event control command is requested to run  simultaneously.
        /// For example, 2 @Start commands are requested at a time.
        /// </summary>
        ResultCode_ExecuteConflict = 112,

        ResultCode_ConnectionLost = 113,

        ResultCode_ParameterExist = 114,

        
        
        /// <summary>
        /// Session timeout
        /// </summary>
        ResultCode_SessionTimeout = 190,

        // *************************************
        //    Each Device Handler Error Code
        //    Range from 200 to 299
        // *************************************

        /// <summary>
        /// General Device Handler Error
        /// </summary>
        ResultCode_DeviceGeneralError = 200,

        /// <summary>
        /// Input's port is not set for device on server side.
        /// This error generally appears when the NVR accesses a non-existing I/O port.
        /// </summary>
        ResultCode_InputNotConfigrued = 201,

        /// <summary>
        /// Device is down
        /// </summary>
        ResultCode_DeviceDown = 202,

        /// <summary>
        /// Device Handler General Error 
        /// </summary>
        ResultCode_DeviceHandlerGeneralError = 203,

        /// <summary>
        /// Device response timeout
        /// </summary>
        ResultCode_DeviceTimeout = 204,

        /// <summary>
        /// Device Connection Lost
        /// </summary>
        ResultCode_DeviceConnectionLost = 205,

        /// <summary>
        /// Invalid device account set on server side. Try re-registering the device.
        /// </summary>
        ResultCode_DeviceBadAuth = 206,

        /// <summary>
        /// Invalid device account has been requested, so permission denied error was returned 
        /// </summary>
        ResultCode_DeviceAccessDenied = 207,

        /// <summary>
        /// General Device Error
        /// </summary>
        ResultCode_DeviceException = 208,

        /// <summary>
        /// Device doesn't support the requested feature
        /// </summary>
        ResultCode_DeviceInputUnsupported = 209,

        /// <summary>
        /// Too many requests to the device
        /// </summary>
        ResultCode_DeviceResourceExhausted = 210,

        /// <summary>
        /// SKCLM specific error (302 ~ 399)
        /// </summary>
        ResultCode_SysErrInvalidParameter = 301,
        ResultCode_IPAddrRetrievalFail = 302,
        ResultCode_PostgreSQLAccessFail = 303,

        /// <summary>
        /// Temporary, to use by .NET only - Unknown error
        /// .NET version == SKCL_UNKNOWN
        /// </summary>
        ResultCode_Unknown = 10001,

        /// <summary>
        /// Temporary, to use by .NET only - Not supported feature
        /// .NET version == SKCL_NOT_SUPPORTED
        /// </summary>
        ResultCode_NotSupported = 10002,

        /// <summary>
        /// Temporary, to use by .NET only - SDK failed to initialize
        /// .NET version == SKCL_SDK_NOT_INIT
        /// </summary>
        ResultCode_SdkNotInit = 10003,

        /// <summary>
        /// Temporary, to use by .NET only - Multiple calls to SKCLAlertsInit are not allowed
        /// .NET version == SKCL_ALERTS_ALREADY_INIT
        /// </summary>
        ResultCode_AlertsAlreadyInit = 10004,

        /// <summary>
        /// Temporary, to use by .NET only - Multiple calls to SKCLAlertsInit are not allowed
        /// .NET version == SKCL_ALERTS_NOT_INIT
        /// </summary>
        ResultCode_AlertsNotInit = 10005,

        /// <summary>
        /// Temporary, to use by .NET only - Attempt to call a function after SKCLClose call
        /// .NET version == SKCL_SDK_CLOSING
        /// </summary>
        ResultCode_SdkClosing = 10006,

        /// <summary>
        /// There is no value in a source
        /// </summary>
        ResultCode_NoValue = 10007
    }
}
