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
        // Other spellings used by the callers, and the outcomes they add.
        LoginSuccess = eSUCCESS,
        LOGIN_RESULT_OK = eSUCCESS,
        LoginSuccessSecondLogon = 9,
        AlreadyLoggedOn = 10,
        LoginUnknownFailure = 11,
        LOGIN_RESULT_GMS_SERVER_NOT_AVAILABLE = 12,
        LOGIN_RESULT_DB_ERR = 13
    };
}
