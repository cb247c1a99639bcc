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
    };
}
