namespace Solrovia.GMS_API.Data.OperationResults
{
    /// <summary>
    /// Success is 0 and GeneralFailure implicitly 1; append new codes rather than insert.
    /// </summary>
    public enum eSiteModeRequestResult: int
    {
        Success = 0,
        GeneralFailure,
        // Other spellings used by the callers, and the outcomes they add.
        SiteModeRequestResult_Success = Success,
        SiteModeRequestResult_GeneralFailure = GeneralFailure
    };
}
