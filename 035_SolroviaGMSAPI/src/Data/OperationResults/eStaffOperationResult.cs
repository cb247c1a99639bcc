namespace Solrovia.GMS_API.Data.OperationResults
{
    /// <summary>
    /// Members count up from Success = 0, so DuplicateVC is 2; adding members mid-list shifts later
    /// values.
    /// </summary>
    public enum eStaffOperationResult : int
    {
        Success = 0,
        GeneralFailure,
        DuplicateVC,
        NotEnoughPrivs,
        WrongOperation,
        // Other spellings used by the callers, and the outcomes they add.
        StaffOperationFailedCommsFailure = 5,
        GMS_RESULT__SUCCESS = Success,
        GMS_RESULT__PERMISSION_DENIED = NotEnoughPrivs
    };
}
