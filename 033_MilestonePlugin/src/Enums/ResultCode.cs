namespace MilestonePlugin.Enums
{
    /// <summary>
    /// Specifies the code associated with the results of a user action
    /// </summary>
    public enum ResultCode
    {
        /// <summary>
        /// No errors occured and the attempt was successful
        /// </summary>
        ResultCode_Success = 0,
        /// <summary>
        /// The server is in a state that failed the validity check. 
        /// </summary>
        ResultCode_GeneralError,
        /// <summary>
        /// The give XML cannot be parsed.
        /// </summary>
        ResultCode_XmlParseError,
        /// <summary>
        /// The request action can not be found on this device.
        /// </summary>
        ResultCode_ScriptNotFound,
        /// <summary>
        /// The parser encounters an error.
        /// </summary>
        ResultCode_ScriptReadFail,
        /// <summary>
        /// One of the parameters is invalid.
        /// </summary>
        ResultCode_ScriptInvalidArgument,
        /// <summary>
        /// Fail to execute the action XML.
        /// </summary>
        ResultCode_ScriptExecuteFail,
        /// <summary>
        /// A required thread cannot be created.
        /// </summary>
        ResultCode_ThreadError,
        /// <summary>
        /// General errors ocurred while trying to create a connection
        /// </summary>
        ResultCode_SocketCreateFail,
        /// <summary>
        /// Unable to connect ot socket using given IP address and port number.
        /// </summary>
        ResultCode_SocketConnectFail,
        /// <summary>
        /// Error ocurred while sending a message to the connected socket.
        /// </summary>
        ResultCode_SocketSendFail,
        /// <summary>
        /// Error ocurred while receiving a response to the connected socket.
        /// </summary>
        ResultCode_SocketRecvFail,
        /// <summary>
        /// Unable to close the connected socket.
        /// </summary>
        ResultCode_SocketCloseFail,
        /// <summary>
        /// Invalid encoder index.
        /// </summary>
        ResultCode_EncoderIndexInvalid,
        /// <summary>
        /// No more resources to satify request.
        /// </summary>
        ResultCode_ResourceExhausted,
        /// <summary>
        /// One of the parameters is invalid.
        /// </summary>
        ResultCode_InvalidArgument = 101,
        /// <summary>
        /// Invalid data in HTTP POST body.
        /// </summary>
        ResultCode_InvalidData,
        /// <summary>
        /// Accessing invalid command.
        /// </summary>
        ResultCode_CommandUnknown,
        /// <summary>
        /// The requested command is not support on the device.
        /// </summary>
        ResultCode_NotImplemented,
        /// <summary>
        /// The requested property is readonly on the device.
        /// </summary>
        ResultCode_PropertyReadonly,
        /// <summary>
        /// The request is denied by the device because of insufficient rights.
        /// </summary>
        ResultCode_AccessDenied,
        /// <summary>
        /// Unable to understand the request message
        /// </summary>
        ResultCode_CommandParseFail,
        /// <summary>
        /// Implicit values continue from ResultCode_CommandParseFail at 107. This one is 108, and
        /// each following member adds one, up to ResultCode_ParameterExist at 114.
        /// </summary>
        ResultCode_PropertyNotWritable,
        ResultCode_ResourceNotFound,
        ResultCode_ResourceNotConfigured,
        ResultCode_Failure,
        ResultCode_ExecuteConflict,
        ResultCode_ConnectionLost,
        ResultCode_ParameterExist,
        /// <summary>
        /// Explicit value. Inserting a member above it will not shift it, but the new member must
        /// stay below 190 to avoid a clash.
        /// </summary>
        ResultCode_SessionTimeout = 190,
        /// <summary>
        /// Starts the device error range at 200. The members below count up from here, ending with
        /// ResultCode_DeviceResourceExhausted at 210.
        /// </summary>
        ResultCode_DeviceGeneralError = 200,
        ResultCode_InputNotConfigrued,
        ResultCode_DeviceDown,
        ResultCode_DeviceHandlerGeneralError,
        ResultCode_DeviceTimeout,
        /// <summary>
        /// Connection to the device is lost.
        /// </summary>
        ResultCode_DeviceConnectionLost,
        /// <summary>
        /// Continues after ResultCode_DeviceConnectionLost at 205, so this is 206.
        /// </summary>
        ResultCode_DeviceBadAuth,
        ResultCode_DeviceAccessDenied,
        ResultCode_DeviceException,
        ResultCode_DeviceInputUnsupported,
        ResultCode_DeviceResourceExhausted,
        /// <summary>
        /// Starts the system error range at 301. ResultCode_IPAddrRetrievalFail is 302 and
        /// ResultCode_PostgreSQLAccessFail is 303.
        /// </summary>
        ResultCode_SysErrInvalidParameter = 301,
        ResultCode_IPAddrRetrievalFail,
        ResultCode_PostgreSQLAccessFail,
        /// <summary>
        /// Unknown error code
        /// </summary>
        ResultCode_Unknown = 10001,
        /// <summary>
        /// Members after ResultCode_Unknown count up from 10001, so this is 10002 and
        /// ResultCode_NoValue is 10007. If the numbers are stored or sent elsewhere, add new
        /// members only at the end of a range.
        /// </summary>
        ResultCode_NotSupported,
        ResultCode_SdkNotInit,
        ResultCode_AlertsAlreadyInit,
        ResultCode_AlertsNotInit,
        ResultCode_SdkClosing,
        ResultCode_NoValue
    };
}
