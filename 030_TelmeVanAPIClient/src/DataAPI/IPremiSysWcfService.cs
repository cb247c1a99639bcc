namespace TelmeVan.APIClient.DataAPI {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="DataAPI.IPremiSysWcfService")]
    public interface IPremiSysWcfService {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AssignTempCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/AssignTempCardResponse")]
        bool AssignTempCard(string Username, string Password, string FirstName, string LastName, string Company, ulong CardNumber, short AccessGroupNumber, System.DateTime ExpirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AssignTempCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/AssignTempCardResponse")]
        System.Threading.Tasks.Task<bool> AssignTempCardAsync(string Username, string Password, string FirstName, string LastName, string Company, ulong CardNumber, short AccessGroupNumber, System.DateTime ExpirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteTempCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteTempCardResponse")]
        bool DeleteTempCard(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteTempCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteTempCardResponse")]
        System.Threading.Tasks.Task<bool> DeleteTempCardAsync(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DisableTempCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/DisableTempCardResponse")]
        bool DisableTempCard(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DisableTempCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/DisableTempCardResponse")]
        System.Threading.Tasks.Task<bool> DisableTempCardAsync(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnableTempCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnableTempCardResponse")]
        bool EnableTempCard(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnableTempCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnableTempCardResponse")]
        System.Threading.Tasks.Task<bool> EnableTempCardAsync(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AssignTempCardToEmployee", ReplyAction="http://tempuri.org/IPremiSysWcfService/AssignTempCardToEmployeeResponse")]
        bool AssignTempCardToEmployee(string Username, string Password, ulong CardHolderID, ulong CardNumber, short AccessGroupNumber, System.DateTime ExpirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AssignTempCardToEmployee", ReplyAction="http://tempuri.org/IPremiSysWcfService/AssignTempCardToEmployeeResponse")]
        System.Threading.Tasks.Task<bool> AssignTempCardToEmployeeAsync(string Username, string Password, ulong CardHolderID, ulong CardNumber, short AccessGroupNumber, System.DateTime ExpirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteTempCardFromEmployee", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteTempCardFromEmployeeResponse")]
        bool DeleteTempCardFromEmployee(string Username, string Password, ulong CardHolderID, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteTempCardFromEmployee", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteTempCardFromEmployeeResponse")]
        System.Threading.Tasks.Task<bool> DeleteTempCardFromEmployeeAsync(string Username, string Password, ulong CardHolderID, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholdersByFullName", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholdersByFullNameResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder[] RetrieveCardholdersByFullName(string Username, string Password, string FirstName, string LastName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholdersByFullName", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholdersByFullNameResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder[]> RetrieveCardholdersByFullNameAsync(string Username, string Password, string FirstName, string LastName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholdersByLastName", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholdersByLastNameResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder[] RetrieveCardholdersByLastName(string Username, string Password, string LastName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholdersByLastName", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholdersByLastNameResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder[]> RetrieveCardholdersByLastNameAsync(string Username, string Password, string LastName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveAccessGroupBySite", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveAccessGroupBySiteResponse")]
        TelmeVan.Common.DataContracts.IDAccessGroup[] RetrieveAccessGroupBySite(string Username, string Password, short SiteID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveAccessGroupBySite", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveAccessGroupBySiteResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDAccessGroup[]> RetrieveAccessGroupBySiteAsync(string Username, string Password, short SiteID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DownloadCardToPanel", ReplyAction="http://tempuri.org/IPremiSysWcfService/DownloadCardToPanelResponse")]
        bool DownloadCardToPanel(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DownloadCardToPanel", ReplyAction="http://tempuri.org/IPremiSysWcfService/DownloadCardToPanelResponse")]
        System.Threading.Tasks.Task<bool> DownloadCardToPanelAsync(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteCardFromPanel", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteCardFromPanelResponse")]
        bool DeleteCardFromPanel(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteCardFromPanel", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteCardFromPanelResponse")]
        System.Threading.Tasks.Task<bool> DeleteCardFromPanelAsync(string Username, string Password, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderPhoto", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderPhotoResponse")]
        byte[] RetrieveCardholderPhoto(string Username, string Password, ulong CardHolderID, bool UseDefault);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderPhoto", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderPhotoResponse")]
        System.Threading.Tasks.Task<byte[]> RetrieveCardholderPhotoAsync(string Username, string Password, ulong CardHolderID, bool UseDefault);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderSignature", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderSignatureResponse")]
        byte[] RetrieveCardholderSignature(string username, string password, ulong cardholderId, bool useDefault);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderSignature", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderSignatureResponse")]
        System.Threading.Tasks.Task<byte[]> RetrieveCardholderSignatureAsync(string username, string password, ulong cardholderId, bool useDefault);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardsUsedByDate", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardsUsedByDateResponse")]
        ulong[] RetrieveCardsUsedByDate(string userName, string password, System.DateTime startDate, System.DateTime endDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardsUsedByDate", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardsUsedByDateResponse")]
        System.Threading.Tasks.Task<ulong[]> RetrieveCardsUsedByDateAsync(string userName, string password, System.DateTime startDate, System.DateTime endDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardTransactions", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardTransactionsResponse")]
        TelmeVan.Common.DataContracts.IDCardHolderTransaction[] RetrieveCardTransactions(string userName, string password, ulong cardNumber, System.DateTime startDate, System.DateTime endDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardTransactions", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardTransactionsResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolderTransaction[]> RetrieveCardTransactionsAsync(string userName, string password, ulong cardNumber, System.DateTime startDate, System.DateTime endDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnumerateSites", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnumerateSitesResponse")]
        TelmeVan.Common.DataContracts.IDSite[] EnumerateSites(string userName, string password, string containsString);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnumerateSites", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnumerateSitesResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDSite[]> EnumerateSitesAsync(string userName, string password, string containsString);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/CreateCardholder", ReplyAction="http://tempuri.org/IPremiSysWcfService/CreateCardholderResponse")]
        ulong CreateCardholder(string userName, string password, string firstName, string lastName, string title);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/CreateCardholder", ReplyAction="http://tempuri.org/IPremiSysWcfService/CreateCardholderResponse")]
        System.Threading.Tasks.Task<ulong> CreateCardholderAsync(string userName, string password, string firstName, string lastName, string title);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AddCardForCardholder", ReplyAction="http://tempuri.org/IPremiSysWcfService/AddCardForCardholderResponse")]
        long AddCardForCardholder(string userName, string password, ulong cardholderId, long cardNumber, short accessGroupNumber, System.DateTime activationDate, System.DateTime expirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AddCardForCardholder", ReplyAction="http://tempuri.org/IPremiSysWcfService/AddCardForCardholderResponse")]
        System.Threading.Tasks.Task<long> AddCardForCardholderAsync(string userName, string password, ulong cardholderId, long cardNumber, short accessGroupNumber, System.DateTime activationDate, System.DateTime expirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/GetPrimaryCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/GetPrimaryCardResponse")]
        long GetPrimaryCard(string userName, string password, ulong cardholderId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/GetPrimaryCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/GetPrimaryCardResponse")]
        System.Threading.Tasks.Task<long> GetPrimaryCardAsync(string userName, string password, ulong cardholderId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReassignCardNumber", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReassignCardNumberResponse")]
        bool ReassignCardNumber(string userName, string password, ulong cardholderId, long existingCardNumber, long newCardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReassignCardNumber", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReassignCardNumberResponse")]
        System.Threading.Tasks.Task<bool> ReassignCardNumberAsync(string userName, string password, ulong cardholderId, long existingCardNumber, long newCardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/CardNumberInUse", ReplyAction="http://tempuri.org/IPremiSysWcfService/CardNumberInUseResponse")]
        bool CardNumberInUse(string userName, string password, long cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/CardNumberInUse", ReplyAction="http://tempuri.org/IPremiSysWcfService/CardNumberInUseResponse")]
        System.Threading.Tasks.Task<bool> CardNumberInUseAsync(string userName, string password, long cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnumerateCardHolders", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnumerateCardHoldersResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder[] EnumerateCardHolders(string userName, string password, string searchFirstName, string searchLastName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnumerateCardHolders", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnumerateCardHoldersResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder[]> EnumerateCardHoldersAsync(string userName, string password, string searchFirstName, string searchLastName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnumerateCardholdersByLastName", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnumerateCardholdersByLastNameResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder[] EnumerateCardholdersByLastName(string username, string password, char lastNameFirstLetter, System.Nullable<int> pageSize, System.Nullable<int> pageNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnumerateCardholdersByLastName", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnumerateCardholdersByLastNameResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder[]> EnumerateCardholdersByLastNameAsync(string username, string password, char lastNameFirstLetter, System.Nullable<int> pageSize, System.Nullable<int> pageNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SearchCardholders", ReplyAction="http://tempuri.org/IPremiSysWcfService/SearchCardholdersResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder[] SearchCardholders(string username, string password, string[] searchTerms, int pageSize, int pageNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SearchCardholders", ReplyAction="http://tempuri.org/IPremiSysWcfService/SearchCardholdersResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder[]> SearchCardholdersAsync(string username, string password, string[] searchTerms, int pageSize, int pageNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/CardHolderRead", ReplyAction="http://tempuri.org/IPremiSysWcfService/CardHolderReadResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder CardHolderRead(string userName, string password, long cardHolderID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/CardHolderRead", ReplyAction="http://tempuri.org/IPremiSysWcfService/CardHolderReadResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder> CardHolderReadAsync(string userName, string password, long cardHolderID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveRawCardholderPhoto", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveRawCardholderPhotoResponse")]
        bool SaveRawCardholderPhoto(string userName, string password, ulong cardholderId, byte[] image, string imageName, bool writeToDataBase);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveRawCardholderPhoto", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveRawCardholderPhotoResponse")]
        System.Threading.Tasks.Task<bool> SaveRawCardholderPhotoAsync(string userName, string password, ulong cardholderId, byte[] image, string imageName, bool writeToDataBase);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnumerateAccessGroups", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnumerateAccessGroupsResponse")]
        TelmeVan.Common.DataContracts.IDAccessGroup[] EnumerateAccessGroups(string userName, string password, string containsString);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/EnumerateAccessGroups", ReplyAction="http://tempuri.org/IPremiSysWcfService/EnumerateAccessGroupsResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDAccessGroup[]> EnumerateAccessGroupsAsync(string userName, string password, string containsString);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AccessGroupsPerCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/AccessGroupsPerCardHolderResponse")]
        TelmeVan.Common.DataContracts.IDAccessGroup[] AccessGroupsPerCardHolder(string userName, string password, ulong cardHolderID, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AccessGroupsPerCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/AccessGroupsPerCardHolderResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDAccessGroup[]> AccessGroupsPerCardHolderAsync(string userName, string password, ulong cardHolderID, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AssignAccessGroups", ReplyAction="http://tempuri.org/IPremiSysWcfService/AssignAccessGroupsResponse")]
        bool AssignAccessGroups(string userName, string password, ulong cardNumber, int[] accessGroupIDs);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AssignAccessGroups", ReplyAction="http://tempuri.org/IPremiSysWcfService/AssignAccessGroupsResponse")]
        System.Threading.Tasks.Task<bool> AssignAccessGroupsAsync(string userName, string password, ulong cardNumber, int[] accessGroupIDs);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/UnAssignAccessGroups", ReplyAction="http://tempuri.org/IPremiSysWcfService/UnAssignAccessGroupsResponse")]
        bool UnAssignAccessGroups(string userName, string password, ulong cardNumber, int[] accessGroupIDs);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/UnAssignAccessGroups", ReplyAction="http://tempuri.org/IPremiSysWcfService/UnAssignAccessGroupsResponse")]
        System.Threading.Tasks.Task<bool> UnAssignAccessGroupsAsync(string userName, string password, ulong cardNumber, int[] accessGroupIDs);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveRawCardholderPhoto", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveRawCardholderPhotoResponse")]
        byte[] RetrieveRawCardholderPhoto(string userName, string password, ulong cardholderId, bool fromDataBase);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveRawCardholderPhoto", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveRawCardholderPhotoResponse")]
        System.Threading.Tasks.Task<byte[]> RetrieveRawCardholderPhotoAsync(string userName, string password, ulong cardholderId, bool fromDataBase);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteCardHolderResponse")]
        bool DeleteCardHolder(string userName, string password, ulong cardholderId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteCardHolderResponse")]
        System.Threading.Tasks.Task<bool> DeleteCardHolderAsync(string userName, string password, ulong cardholderId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveCardHolderResponse")]
        bool SaveCardHolder(string userName, string password, ulong cardHolderID, string firstName, string middleInit, string lastName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveCardHolderResponse")]
        System.Threading.Tasks.Task<bool> SaveCardHolderAsync(string userName, string password, ulong cardHolderID, string firstName, string middleInit, string lastName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveCardResponse")]
        bool SaveCard(string userName, string password, ulong CardNumber, System.DateTime ActivationDate, System.DateTime ExpirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveCardResponse")]
        System.Threading.Tasks.Task<bool> SaveCardAsync(string userName, string password, ulong CardNumber, System.DateTime ActivationDate, System.DateTime ExpirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/CreateCardholderEx", ReplyAction="http://tempuri.org/IPremiSysWcfService/CreateCardholderExResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder CreateCardholderEx(string userName, string password, TelmeVan.Common.DataContracts.IDCardHolder cardHolderData);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/CreateCardholderEx", ReplyAction="http://tempuri.org/IPremiSysWcfService/CreateCardholderExResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder> CreateCardholderExAsync(string userName, string password, TelmeVan.Common.DataContracts.IDCardHolder cardHolderData);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByCardHolderID", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByCardHolderIDResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder RetrieveCardholderByCardHolderID(string userName, string password, ulong cardHolderID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByCardHolderID", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByCardHolderIDResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder> RetrieveCardholderByCardHolderIDAsync(string userName, string password, ulong cardHolderID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveCardHolderEx", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveCardHolderExResponse")]
        bool SaveCardHolderEx(string userName, string password, TelmeVan.Common.DataContracts.IDCardHolder cardHolderData);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveCardHolderEx", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveCardHolderExResponse")]
        System.Threading.Tasks.Task<bool> SaveCardHolderExAsync(string userName, string password, TelmeVan.Common.DataContracts.IDCardHolder cardHolderData);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderIDByCardNumber", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderIDByCardNumberResponse")]
        ulong RetrieveCardholderIDByCardNumber(string userName, string password, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderIDByCardNumber", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderIDByCardNumberResponse")]
        System.Threading.Tasks.Task<ulong> RetrieveCardholderIDByCardNumberAsync(string userName, string password, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveBadgeTypeIDByDesc", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveBadgeTypeIDByDescResponse")]
        short RetrieveBadgeTypeIDByDesc(string userName, string password, string desc);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveBadgeTypeIDByDesc", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveBadgeTypeIDByDescResponse")]
        System.Threading.Tasks.Task<short> RetrieveBadgeTypeIDByDescAsync(string userName, string password, string desc);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AddCardForCardholderEx", ReplyAction="http://tempuri.org/IPremiSysWcfService/AddCardForCardholderExResponse")]
        long AddCardForCardholderEx(string userName, string password, ulong cardholderId, long cardNumber, short accessGroupNumber, System.Nullable<System.DateTime> activationDate, System.Nullable<System.DateTime> expirationDate, System.Nullable<System.DateTime> issueDate, System.Nullable<short> badgeTypeID, bool isPrimary);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AddCardForCardholderEx", ReplyAction="http://tempuri.org/IPremiSysWcfService/AddCardForCardholderExResponse")]
        System.Threading.Tasks.Task<long> AddCardForCardholderExAsync(string userName, string password, ulong cardholderId, long cardNumber, short accessGroupNumber, System.Nullable<System.DateTime> activationDate, System.Nullable<System.DateTime> expirationDate, System.Nullable<System.DateTime> issueDate, System.Nullable<short> badgeTypeID, bool isPrimary);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AssignTempCardToCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/AssignTempCardToCardHolderResponse")]
        bool AssignTempCardToCardHolder(string userName, string password, ulong CardHolderID, ulong CardNumber, System.DateTime ExpirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AssignTempCardToCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/AssignTempCardToCardHolderResponse")]
        System.Threading.Tasks.Task<bool> AssignTempCardToCardHolderAsync(string userName, string password, ulong CardHolderID, ulong CardNumber, System.DateTime ExpirationDate);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteTempCardFromCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteTempCardFromCardHolderResponse")]
        bool DeleteTempCardFromCardHolder(string userName, string password, ulong CardHolderID, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteTempCardFromCardHolder", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteTempCardFromCardHolderResponse")]
        System.Threading.Tasks.Task<bool> DeleteTempCardFromCardHolderAsync(string userName, string password, ulong CardHolderID, ulong CardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardResponse")]
        TelmeVan.Common.DataContracts.IDCard RetrieveCard(string Username, string Password, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCard> RetrieveCardAsync(string Username, string Password, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveAccessCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveAccessCardResponse")]
        bool SaveAccessCard(string Username, string Password, TelmeVan.Common.DataContracts.IDCard cardData);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveAccessCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveAccessCardResponse")]
        System.Threading.Tasks.Task<bool> SaveAccessCardAsync(string Username, string Password, TelmeVan.Common.DataContracts.IDCard cardData);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveAccessCardEx", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveAccessCardExResponse")]
        bool SaveAccessCardEx(string Username, string Password, TelmeVan.Common.DataContracts.IDCard cardData);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveAccessCardEx", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveAccessCardExResponse")]
        System.Threading.Tasks.Task<bool> SaveAccessCardExAsync(string Username, string Password, TelmeVan.Common.DataContracts.IDCard cardData);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByEmployeeID", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByEmployeeIDResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder RetrieveCardholderByEmployeeID(string Username, string Password, int employeeNum);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByEmployeeID", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByEmployeeIDResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder> RetrieveCardholderByEmployeeIDAsync(string Username, string Password, int employeeNum);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByEmployeeIDChar", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByEmployeeIDCharResponse")]
        TelmeVan.Common.DataContracts.IDCardHolder RetrieveCardholderByEmployeeIDChar(string Username, string Password, string employeeNumChar);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByEmployeeIDChar", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderByEmployeeIDCharResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDCardHolder> RetrieveCardholderByEmployeeIDCharAsync(string Username, string Password, string employeeNumChar);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderPage", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderPageResponse")]
        RetrieveCardholderPageResponse RetrieveCardholderPage(RetrieveCardholderPageRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderPage", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveCardholderPageResponse")]
        System.Threading.Tasks.Task<RetrieveCardholderPageResponse> RetrieveCardholderPageAsync(RetrieveCardholderPageRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveImage", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveImageResponse")]
        bool SaveImage(string Username, string Password, ulong cardholderId, byte[] image);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveImage", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveImageResponse")]
        System.Threading.Tasks.Task<bool> SaveImageAsync(string Username, string Password, ulong cardholderId, byte[] image);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveSignature", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveSignatureResponse")]
        bool SaveSignature(string username, string password, ulong cardholderId, byte[] image);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveSignature", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveSignatureResponse")]
        System.Threading.Tasks.Task<bool> SaveSignatureAsync(string username, string password, ulong cardholderId, byte[] image);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveFullCardHolderDataByCardHolderId", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveFullCardHolderDataByCardHolderIdResponse")]
        System.Data.DataSet RetrieveFullCardHolderDataByCardHolderId(string username, string password, ulong cardholderId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveFullCardHolderDataByCardHolderId", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveFullCardHolderDataByCardHolderIdResponse")]
        System.Threading.Tasks.Task<System.Data.DataSet> RetrieveFullCardHolderDataByCardHolderIdAsync(string username, string password, ulong cardholderId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveFullCardHolderData", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveFullCardHolderDataResponse")]
        bool SaveFullCardHolderData(string username, string password, System.Data.DataSet dataSet);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveFullCardHolderData", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveFullCardHolderDataResponse")]
        System.Threading.Tasks.Task<bool> SaveFullCardHolderDataAsync(string username, string password, System.Data.DataSet dataSet);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveCardholderTableData", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveCardholderTableDataResponse")]
        bool SaveCardholderTableData(string username, string password, System.Data.DataSet dataSet);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/SaveCardholderTableData", ReplyAction="http://tempuri.org/IPremiSysWcfService/SaveCardholderTableDataResponse")]
        System.Threading.Tasks.Task<bool> SaveCardholderTableDataAsync(string username, string password, System.Data.DataSet dataSet);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveDbSchemaInfo", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveDbSchemaInfoResponse")]
        System.Data.DataSet RetrieveDbSchemaInfo(string username, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RetrieveDbSchemaInfo", ReplyAction="http://tempuri.org/IPremiSysWcfService/RetrieveDbSchemaInfoResponse")]
        System.Threading.Tasks.Task<System.Data.DataSet> RetrieveDbSchemaInfoAsync(string username, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AddCardReaderAssignment", ReplyAction="http://tempuri.org/IPremiSysWcfService/AddCardReaderAssignmentResponse")]
        bool AddCardReaderAssignment(string username, string password, ulong cardNumber, short namespaceId, short acrId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AddCardReaderAssignment", ReplyAction="http://tempuri.org/IPremiSysWcfService/AddCardReaderAssignmentResponse")]
        System.Threading.Tasks.Task<bool> AddCardReaderAssignmentAsync(string username, string password, ulong cardNumber, short namespaceId, short acrId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteCardReaderAssignment", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteCardReaderAssignmentResponse")]
        bool DeleteCardReaderAssignment(string username, string password, ulong cardNumber, short namespaceId, short acrId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteCardReaderAssignment", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteCardReaderAssignmentResponse")]
        System.Threading.Tasks.Task<bool> DeleteCardReaderAssignmentAsync(string username, string password, ulong cardNumber, short namespaceId, short acrId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReadCardReaderAssignment", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReadCardReaderAssignmentResponse")]
        System.Tuple<short, short>[] ReadCardReaderAssignment(string username, string password, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReadCardReaderAssignment", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReadCardReaderAssignmentResponse")]
        System.Threading.Tasks.Task<System.Tuple<short, short>[]> ReadCardReaderAssignmentAsync(string username, string password, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReadCardholderAccessGroups", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReadCardholderAccessGroupsResponse")]
        TelmeVan.Common.DataContracts.IDAccessGroup[] ReadCardholderAccessGroups(string username, string password, long cardholderID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReadCardholderAccessGroups", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReadCardholderAccessGroupsResponse")]
        System.Threading.Tasks.Task<TelmeVan.Common.DataContracts.IDAccessGroup[]> ReadCardholderAccessGroupsAsync(string username, string password, long cardholderID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AddCardDeviceRights", ReplyAction="http://tempuri.org/IPremiSysWcfService/AddCardDeviceRightsResponse")]
        bool AddCardDeviceRights(string username, string password, long cardNumber, Node[] devices);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/AddCardDeviceRights", ReplyAction="http://tempuri.org/IPremiSysWcfService/AddCardDeviceRightsResponse")]
        System.Threading.Tasks.Task<bool> AddCardDeviceRightsAsync(string username, string password, long cardNumber, Node[] devices);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RemoveCardDeviceRights", ReplyAction="http://tempuri.org/IPremiSysWcfService/RemoveCardDeviceRightsResponse")]
        bool RemoveCardDeviceRights(string username, string password, long cardNumber, Node[] devices);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/RemoveCardDeviceRights", ReplyAction="http://tempuri.org/IPremiSysWcfService/RemoveCardDeviceRightsResponse")]
        System.Threading.Tasks.Task<bool> RemoveCardDeviceRightsAsync(string username, string password, long cardNumber, Node[] devices);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReadCardholderDeviceRights", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReadCardholderDeviceRightsResponse")]
        Node[] ReadCardholderDeviceRights(string username, string password, long cardholderID, System.Nullable<long> cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReadCardholderDeviceRights", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReadCardholderDeviceRightsResponse")]
        System.Threading.Tasks.Task<Node[]> ReadCardholderDeviceRightsAsync(string username, string password, long cardholderID, System.Nullable<long> cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReadCardholderCards", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReadCardholderCardsResponse")]
        long[] ReadCardholderCards(string username, string password, long cardholderID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/ReadCardholderCards", ReplyAction="http://tempuri.org/IPremiSysWcfService/ReadCardholderCardsResponse")]
        System.Threading.Tasks.Task<long[]> ReadCardholderCardsAsync(string username, string password, long cardholderID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/GetLastUsedSiteCode", ReplyAction="http://tempuri.org/IPremiSysWcfService/GetLastUsedSiteCodeResponse")]
        int GetLastUsedSiteCode(string username, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/GetLastUsedSiteCode", ReplyAction="http://tempuri.org/IPremiSysWcfService/GetLastUsedSiteCodeResponse")]
        System.Threading.Tasks.Task<int> GetLastUsedSiteCodeAsync(string username, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/GetSiteCodes", ReplyAction="http://tempuri.org/IPremiSysWcfService/GetSiteCodesResponse")]
        int[] GetSiteCodes(string username, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/GetSiteCodes", ReplyAction="http://tempuri.org/IPremiSysWcfService/GetSiteCodesResponse")]
        System.Threading.Tasks.Task<int[]> GetSiteCodesAsync(string username, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteCardResponse")]
        void DeleteCard(string username, string password, long cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/DeleteCard", ReplyAction="http://tempuri.org/IPremiSysWcfService/DeleteCardResponse")]
        System.Threading.Tasks.Task DeleteCardAsync(string username, string password, long cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/GetCardholderGroupCounts", ReplyAction="http://tempuri.org/IPremiSysWcfService/GetCardholderGroupCountsResponse")]
        System.Collections.Generic.Dictionary<string, long> GetCardholderGroupCounts(string username, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPremiSysWcfService/GetCardholderGroupCounts", ReplyAction="http://tempuri.org/IPremiSysWcfService/GetCardholderGroupCountsResponse")]
        System.Threading.Tasks.Task<System.Collections.Generic.Dictionary<string, long>> GetCardholderGroupCountsAsync(string username, string password);
    }
}
