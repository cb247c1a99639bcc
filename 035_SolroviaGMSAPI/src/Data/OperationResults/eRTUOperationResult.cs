namespace Solrovia.GMS_API.Data.OperationResults
{
    /// <summary>
    /// Values after Success are implicit (1 to 4), so inserting or reordering members renumbers
    /// every later code.
    /// </summary>
    public enum eRTUOperationResult: int
    {
        Success = 0,
        GeneralFailure,
        NotEnoughPrivs,
        PartitioningBlocked,
        WrongOperation,
        // Other spellings used by the callers, and the outcomes they add.
        RTUOperationFailedModemFailure = 5,
        PERMISSION_DENIED = NotEnoughPrivs,
        OPERATOR_CANNOT_SEE_RTU = PartitioningBlocked
    };
}
