namespace Solrovia.GMS_API.Operators
{
    /// <summary>
    /// No explicit values: eSUCCESS is 0 and each later member is one higher, so order is the
    /// contract.
    /// </summary>
    public enum tLoginResult: int
    {
        eSUCCESS, 
        eINVALID, 
        eTOO_MANY, 
        eOFF_TIME, 
        eLOCKED, 
        eACCOUNT_EXP, 
        ePASSWORD_EXP, 
        eTRY_AGAIN,
        eUNLICENSED,
    };
}
