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
    };
}
