namespace Solrovia.GMS_API
{
    /// <summary>
    /// Fields types that are corresponding with the table on card fields in 
    /// the dataabse (DDE.mdb) (Personal, Temporary cards and CDF part)
    /// Fields that are having the List of assigned Names/Titles from the db
    /// table through the server.
    /// </summary>
    public enum NamedIDType
    {
        /// <summary>
        /// -1 marks an unknown type, below the 0-based real types, so it never collides with one of
        /// them.
        /// </summary>
        eUnknownType = -1,
        eCardType = 0,
        /// <summary>
        /// The following values run on from 0 in order, so inserting a member shifts the numbers of
        /// every member after it.
        /// </summary>
        eCardStatus,
        eUserType,
        eDepartment,
        ePersonTitle,
        eCardTransactionType,
        eStaffPosition,

        // The same kinds under the names other parts use.
        None = eUnknownType,
        CardType = eCardType, BOLT_CARD_TYPES = eCardType, NamedIDTypeCardType = eCardType,
        CardStatus = eCardStatus, CARD_STATUS = eCardStatus,
        CardUserType = eUserType, CARD_USER_TYPES = eUserType, NamedIDTypeAccessRight = eUserType,
        Department = eDepartment, CARD_USER_DEPARTMENTS = eDepartment, CARD_DEPARTMENT = eDepartment,
        Title = ePersonTitle, CARD_USER_TITLES = ePersonTitle,
        CastType = eCardTransactionType,
        StaffPosition = eStaffPosition
    }
}
