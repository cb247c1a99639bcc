using System.Linq;

namespace Solrovia.GMS_API.Data.OperationResults
{
    /// <summary>
    /// Common operations return results
    /// </summary>
    /// 
    public enum eCommonOperationResult
    {
        /// <summary>
        /// Zero means success in this and every result enum here, so a default value reads as
        /// success.
        /// </summary>
        Success = 0,		///< All operations where the command has been successfully executed must return this value.
        /// <summary>
        /// The value is set explicitly to 1. The members after it continue from there:
        /// GeneralFailure is 2, NotEnoughPrivs is 3 and PartitioningBlocked is 4.
        /// </summary>
        Fail = 1,			///< All operations where sequential multiple configuration settings would/could fail at point of execution, while not currently failing at point of test.
        GeneralFailure,		///< All operations where there was a problem executing the configuration.
        NotEnoughPrivs,		///< All operations that is followed by checking the given operator privileges OR not allowed operation in the Xtended mode.
        PartitioningBlocked, /*! All operations that is blocked due to the partitioning parameters set to true 
                             *                                     along with the checking of the operator allowed privileges. */
        // Other spellings used by the callers, and the outcomes they add.
        Sucessful = Success,
        GMS_RESULT__SUCCESS = Success,
        GMS_RESULT__FAILURE = GeneralFailure,
        GMS_RESULT__PERMISSION_DENIED = NotEnoughPrivs
    }

    /// <summary>
    /// RTU operations' codes
    /// </summary>
    public enum eGmsMetricsRequestResult
    {
        /// <summary>
        /// The values are explicit, so the numbers are fixed by the code and do not depend on
        /// member order.
        /// </summary>
        Success = 0,        ///< The command has been successfully executed and the resopnse has been sent out.
        Unknown = 1,        ///< When comming for the statistics from invalid object ID - RTU.
        GeneralFailure = 2,	///<The command has been recieved but there was a general failure during the execution.
        // Other spellings used by the callers, and the outcomes they add.
        GmsMetricsRequestResult_Success = Success,
        GmsMetricsRequestResult_Unknown = Unknown,
        GmsMetricsRequestResult_GeneralFailure = GeneralFailure
    }

    /// <summary>
    /// Logon commands return results
    /// </summary>
    /// 
    public enum eLogonOperationResult
    {
        Success = 0,            ///< The command has been successfully executed and the operator has been signed on the system.
        Fail = 1,               ///< When wrong login details were sent through by client
        Lock = 2,		        ///< When the system lock ups are set and there were more failures than the limit.
        GeneralFailure = 3,     ///< The command has been recieved but there was a general failure during the execution.
        /// <summary>
        /// Reserved; no shown code returns it.
        /// </summary>
        OffTime = 4,		    ///< When the login is send outside the valid shift taime limitation. RESERVED
        /// <summary>
        /// Marked unused; kept so the numbering stays fixed.
        /// </summary>
        TooMany = 5,      	    ///< When the number of operators logged on is larger than the setting in the maximum license. NOT USED
        // Other spellings used by the callers, and the outcomes they add.
        SuccessSecondLogon = 6,
        AlreadyLoggedOn = 7,
        FailureCommsFailure = 8
    }

    /// <summary>
    /// KH operations returning results
    /// </summary>
    /// 
    public enum eKeyHolderOperationResult
    {
        /// <summary>
        /// Numbered differently from the common results: here GeneralFailure is 1, not 2.
        /// </summary>
        Success = 0,                ///< The command has been successfully executed on the RTU.
        GeneralFailure = 1,         ///< The command has been recieved but there was a general failure during the execution.
        NoSiteData = 2,		        ///< No site data found or allocated for the given site name for KH.
        DuplicateVC = 3,            ///< Duplicate VC within the requested - updated site and the same RTU in the different sites.
        InvalidContactRank = 4,     ///< Duplicate handling order found, or handling order outside range.
        NotEnoughPrivs = 5,         ///< Cardholder privilege, or permission on operator profile, or allowed in Xtended mode.
        PartitioningBlocked = 6,    ///< When the partitioning param is set on and the operator is not allocated in any of the KH sites.
        WrongOperation  = 7,         ///< When the operator tries to create a KH staff in the non-KH supporting system
        // Other spellings used by the callers, and the outcomes they add.
        KeyHolderOperationFailedCommsFailure = 8,
        GMS_RESULT__SUCCESS = Success,
        GMS_RESULT__PERMISSION_DENIED = NotEnoughPrivs
    }

    /// <summary>
    /// Cards operations returning results
    /// </summary>
    /// 
    public enum eCardOperationResult
    {
        /// <summary>
        /// NotEnoughPrivs is 3 here, not 5 as in the key-holder results, so codes must not be
        /// compared across enums.
        /// </summary>
        Success = 0,                ///< The command has been successfully executed on the RTU.
        GeneralFailure  = 1,        ///< The command has been recieved but there was a general failure during the execution.
        NonUniqueCardNo = 2,		///< The card number of the new card is already exist. 
        NotEnoughPrivs  = 3,        ///< Cardholder privilege, or permission on operator profile, or allowed in Xtended mode.
        PartitioningBlocked = 4,    ///< When the partitioning param is set on and either the operator is not allocated in the isuing cardholder sites, or the card is not partitioned and the partition ALL is not set.
        WrongOperation = 5,         ///< When the cardholder of the card does not exist.
        /// <summary>
        /// The number 127 in the note is a fixed queue limit; going past it gives this code.
        /// </summary>
        TooManyTasks = 6,            ///< When trying to add to the task queue task which cut the protocol requirements (127 tasks)
        // Other spellings used by the callers, and the outcomes they add.
        CardOperationDBCommsfailure = 7,
        NoRights = NotEnoughPrivs,
        Failed = GeneralFailure,
        NoCodeDefined = 8,
        CannotAccessSomePorts = 9
    }

    /// <summary>
    /// FAG operations returning results
    /// </summary>
    /// 
    public enum eFagOperationResult
    {
        Success             = 0,    ///< The command has been successfully executed on the RTU.
        GeneralFailure      = 1,     ///< The command has been recieved but there was a general failure during the execution.
        // Other spellings used by the callers, and the outcomes they add.
        FagOperationFailedCommsFailure = 2
    }


    /// <summary>
    /// Acknowledging of the alarm operations returning results
    /// </summary>
    /// 
    public enum eGagOperationResult
    {
        /// <summary>
        /// Code 3 signals that the alarm is already in the active queue.
        /// </summary>
        Success             = 0,    ///< The command has been successfully executed on the RTU.
        GeneralFailure      = 1,    ///< The command has been recieved but there was a general failure during the execution.
        InvalidParameters   = 2,
        DuplicateConfig     = 3,     ///< Already in alarm active queue.
        // Other spellings used by the callers, and the outcomes they add.
        GagAccessIDInUse = 4,
        GagOperationFailedCommsFailure = 5,
        NEGATIVE = InvalidParameters,
        DUPLICATELE_NAME = DuplicateConfig
    }

    /// <summary>
    /// Suspension of the alarm alarm operations returning results
    /// </summary>
    /// 
    public enum eGrgOperationResult
    {
        Success             = 0,    ///< The command has been successfully executed on the RTU.
        GeneralFailure      = 1,    ///< The command has been recieved but there was a general failure during the execution.
        InvalidParameters   = 2,
        /// <summary>
        /// This suspension code has the same numbers as the acknowledge enum but carries no
        /// description.
        /// </summary>
        DuplicateConfig     = 3,
        // Other spellings used by the callers, and the outcomes they add.
        GrgAccessIDInUse = 4,
        GrgOperationFailedCommsFailure = 5,
        NEGATIVE = InvalidParameters,
        DUPLICATELE_NAME = DuplicateConfig
    }

    /// <summary>
    /// Cardholder operations returning results
    /// </summary>
    /// 
    public enum eCardholderOperationResult
    {
        Success                 = 0,    ///< The command has been successfully executed on the RTU.
        GeneralFailure          = 1,    ///< The command has been received but there was a general failure during the execution.
        NonUniqueCardholderID   = 2,	///< The cardholder of the new cardholder is already exist.
        NotEnoughPrivs          = 3,    ///< Cardholder privilege, or permission on operator profile, or allowed in Xtended mode.
        PartitioningBlocked     = 4,    ///< When the partitioning param is set on and either the operator is not allocated in the cardholder sites and partition all is not set.
        /// <summary>
        /// Marked reserved.
        /// </summary>
        WrongOperation          = 5,     ///< Exceeded card table number. RESERVED
        // Other spellings used by the callers, and the outcomes they add.
        NoRights = NotEnoughPrivs,
        Failed = GeneralFailure,
        CannotAccessSomePorts = 9,
        CodeMismatch = 10
    }

    /// <summary>
    /// Badging operations returning results
    /// </summary>
    /// 
    public enum eBadgingResult
    {
        Success = 0,                ///< The command has been successfully executed on the RTU.
        GeneralFailure = 1,         ///< The command has been received but there was a general failure during the execution.
        /// <summary>
        /// Returned when the provider updates no card data.
        /// </summary>
        CdfMissing = 2		        ///< No Cdf has been updated by the provider DLL
    }

    /// <summary>
    /// Import/Export file opertaions return codes
    /// </summary>
    /// 
    public enum eGmsFileOperationResult
    {
        /// <summary>
        /// Unlike the other enums here, success is named OK, though its value is still 0.
        /// </summary>
        OK                  = 0,	/// Operation has been successfully executed
	    FileDoesNotExists   = 1,    /// The required file to opertaion does not exist.
	    FileSame            = 2,	/// Attempting to open the same file for the same operation, as he current system configuration (export/import)
	    WriteFailed         = 3,		/// File write/read failed.
        // Other spellings used by the callers, and the outcomes they add.
        FileOperationOk = OK,
        Destination_file_not_found = FileDoesNotExists,
        Destination_file_is_actual = FileSame,
        GMS_RESULT__FILE_OPERATION_IS_SUCCESSFULL = OK
    }
}
