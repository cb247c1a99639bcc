namespace TelmeVan.APIClient.DataAPI {
    using System.Data;
    using TelmeVan.Common.DataContracts;
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class PremiSysWcfServiceClient : System.ServiceModel.ClientBase<IPremiSysWcfService>, IPremiSysWcfService {
        
        public PremiSysWcfServiceClient() {
        }
        
        public PremiSysWcfServiceClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public PremiSysWcfServiceClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public PremiSysWcfServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public PremiSysWcfServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public bool AssignTempCard(string Username, string Password, string FirstName, string LastName, string Company, ulong CardNumber, short AccessGroupNumber, System.DateTime ExpirationDate) {
            return base.Channel.AssignTempCard(Username, Password, FirstName, LastName, Company, CardNumber, AccessGroupNumber, ExpirationDate);
        }
        
        public System.Threading.Tasks.Task<bool> AssignTempCardAsync(string Username, string Password, string FirstName, string LastName, string Company, ulong CardNumber, short AccessGroupNumber, System.DateTime ExpirationDate) {
            return base.Channel.AssignTempCardAsync(Username, Password, FirstName, LastName, Company, CardNumber, AccessGroupNumber, ExpirationDate);
        }
        
        public bool DeleteTempCard(string Username, string Password, ulong CardNumber) {
            return base.Channel.DeleteTempCard(Username, Password, CardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> DeleteTempCardAsync(string Username, string Password, ulong CardNumber) {
            return base.Channel.DeleteTempCardAsync(Username, Password, CardNumber);
        }
        
        public bool DisableTempCard(string Username, string Password, ulong CardNumber) {
            return base.Channel.DisableTempCard(Username, Password, CardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> DisableTempCardAsync(string Username, string Password, ulong CardNumber) {
            return base.Channel.DisableTempCardAsync(Username, Password, CardNumber);
        }
        
        public bool EnableTempCard(string Username, string Password, ulong CardNumber) {
            return base.Channel.EnableTempCard(Username, Password, CardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> EnableTempCardAsync(string Username, string Password, ulong CardNumber) {
            return base.Channel.EnableTempCardAsync(Username, Password, CardNumber);
        }
        
        public bool AssignTempCardToEmployee(string Username, string Password, ulong CardHolderID, ulong CardNumber, short AccessGroupNumber, System.DateTime ExpirationDate) {
            return base.Channel.AssignTempCardToEmployee(Username, Password, CardHolderID, CardNumber, AccessGroupNumber, ExpirationDate);
        }
        
        public System.Threading.Tasks.Task<bool> AssignTempCardToEmployeeAsync(string Username, string Password, ulong CardHolderID, ulong CardNumber, short AccessGroupNumber, System.DateTime ExpirationDate) {
            return base.Channel.AssignTempCardToEmployeeAsync(Username, Password, CardHolderID, CardNumber, AccessGroupNumber, ExpirationDate);
        }
        
        public bool DeleteTempCardFromEmployee(string Username, string Password, ulong CardHolderID, ulong CardNumber) {
            return base.Channel.DeleteTempCardFromEmployee(Username, Password, CardHolderID, CardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> DeleteTempCardFromEmployeeAsync(string Username, string Password, ulong CardHolderID, ulong CardNumber) {
            return base.Channel.DeleteTempCardFromEmployeeAsync(Username, Password, CardHolderID, CardNumber);
        }
        
        public IDCardHolder[] RetrieveCardholdersByFullName(string Username, string Password, string FirstName, string LastName) {
            return base.Channel.RetrieveCardholdersByFullName(Username, Password, FirstName, LastName);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder[]> RetrieveCardholdersByFullNameAsync(string Username, string Password, string FirstName, string LastName) {
            return base.Channel.RetrieveCardholdersByFullNameAsync(Username, Password, FirstName, LastName);
        }
        
        public IDCardHolder[] RetrieveCardholdersByLastName(string Username, string Password, string LastName) {
            return base.Channel.RetrieveCardholdersByLastName(Username, Password, LastName);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder[]> RetrieveCardholdersByLastNameAsync(string Username, string Password, string LastName) {
            return base.Channel.RetrieveCardholdersByLastNameAsync(Username, Password, LastName);
        }
        
        public IDAccessGroup[] RetrieveAccessGroupBySite(string Username, string Password, short SiteID) {
            return base.Channel.RetrieveAccessGroupBySite(Username, Password, SiteID);
        }
        
        public System.Threading.Tasks.Task<IDAccessGroup[]> RetrieveAccessGroupBySiteAsync(string Username, string Password, short SiteID) {
            return base.Channel.RetrieveAccessGroupBySiteAsync(Username, Password, SiteID);
        }
        
        public bool DownloadCardToPanel(string Username, string Password, ulong CardNumber) {
            return base.Channel.DownloadCardToPanel(Username, Password, CardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> DownloadCardToPanelAsync(string Username, string Password, ulong CardNumber) {
            return base.Channel.DownloadCardToPanelAsync(Username, Password, CardNumber);
        }
        
        public bool DeleteCardFromPanel(string Username, string Password, ulong CardNumber) {
            return base.Channel.DeleteCardFromPanel(Username, Password, CardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> DeleteCardFromPanelAsync(string Username, string Password, ulong CardNumber) {
            return base.Channel.DeleteCardFromPanelAsync(Username, Password, CardNumber);
        }
        
        public byte[] RetrieveCardholderPhoto(string Username, string Password, ulong CardHolderID, bool UseDefault) {
            return base.Channel.RetrieveCardholderPhoto(Username, Password, CardHolderID, UseDefault);
        }
        
        public System.Threading.Tasks.Task<byte[]> RetrieveCardholderPhotoAsync(string Username, string Password, ulong CardHolderID, bool UseDefault) {
            return base.Channel.RetrieveCardholderPhotoAsync(Username, Password, CardHolderID, UseDefault);
        }
        
        public byte[] RetrieveCardholderSignature(string username, string password, ulong cardholderId, bool useDefault) {
            return base.Channel.RetrieveCardholderSignature(username, password, cardholderId, useDefault);
        }
        
        public System.Threading.Tasks.Task<byte[]> RetrieveCardholderSignatureAsync(string username, string password, ulong cardholderId, bool useDefault) {
            return base.Channel.RetrieveCardholderSignatureAsync(username, password, cardholderId, useDefault);
        }
        
        public ulong[] RetrieveCardsUsedByDate(string userName, string password, System.DateTime startDate, System.DateTime endDate) {
            return base.Channel.RetrieveCardsUsedByDate(userName, password, startDate, endDate);
        }
        
        public System.Threading.Tasks.Task<ulong[]> RetrieveCardsUsedByDateAsync(string userName, string password, System.DateTime startDate, System.DateTime endDate) {
            return base.Channel.RetrieveCardsUsedByDateAsync(userName, password, startDate, endDate);
        }
        
        public IDCardHolderTransaction[] RetrieveCardTransactions(string userName, string password, ulong cardNumber, System.DateTime startDate, System.DateTime endDate) {
            return base.Channel.RetrieveCardTransactions(userName, password, cardNumber, startDate, endDate);
        }
        
        public System.Threading.Tasks.Task<IDCardHolderTransaction[]> RetrieveCardTransactionsAsync(string userName, string password, ulong cardNumber, System.DateTime startDate, System.DateTime endDate) {
            return base.Channel.RetrieveCardTransactionsAsync(userName, password, cardNumber, startDate, endDate);
        }
        
        public IDSite[] EnumerateSites(string userName, string password, string containsString) {
            return base.Channel.EnumerateSites(userName, password, containsString);
        }
        
        public System.Threading.Tasks.Task<IDSite[]> EnumerateSitesAsync(string userName, string password, string containsString) {
            return base.Channel.EnumerateSitesAsync(userName, password, containsString);
        }
        
        public ulong CreateCardholder(string userName, string password, string firstName, string lastName, string title) {
            return base.Channel.CreateCardholder(userName, password, firstName, lastName, title);
        }
        
        public System.Threading.Tasks.Task<ulong> CreateCardholderAsync(string userName, string password, string firstName, string lastName, string title) {
            return base.Channel.CreateCardholderAsync(userName, password, firstName, lastName, title);
        }
        
        public long AddCardForCardholder(string userName, string password, ulong cardholderId, long cardNumber, short accessGroupNumber, System.DateTime activationDate, System.DateTime expirationDate) {
            return base.Channel.AddCardForCardholder(userName, password, cardholderId, cardNumber, accessGroupNumber, activationDate, expirationDate);
        }
        
        public System.Threading.Tasks.Task<long> AddCardForCardholderAsync(string userName, string password, ulong cardholderId, long cardNumber, short accessGroupNumber, System.DateTime activationDate, System.DateTime expirationDate) {
            return base.Channel.AddCardForCardholderAsync(userName, password, cardholderId, cardNumber, accessGroupNumber, activationDate, expirationDate);
        }
        
        public long GetPrimaryCard(string userName, string password, ulong cardholderId) {
            return base.Channel.GetPrimaryCard(userName, password, cardholderId);
        }
        
        public System.Threading.Tasks.Task<long> GetPrimaryCardAsync(string userName, string password, ulong cardholderId) {
            return base.Channel.GetPrimaryCardAsync(userName, password, cardholderId);
        }
        
        public bool ReassignCardNumber(string userName, string password, ulong cardholderId, long existingCardNumber, long newCardNumber) {
            return base.Channel.ReassignCardNumber(userName, password, cardholderId, existingCardNumber, newCardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> ReassignCardNumberAsync(string userName, string password, ulong cardholderId, long existingCardNumber, long newCardNumber) {
            return base.Channel.ReassignCardNumberAsync(userName, password, cardholderId, existingCardNumber, newCardNumber);
        }
        
        public bool CardNumberInUse(string userName, string password, long cardNumber) {
            return base.Channel.CardNumberInUse(userName, password, cardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> CardNumberInUseAsync(string userName, string password, long cardNumber) {
            return base.Channel.CardNumberInUseAsync(userName, password, cardNumber);
        }
        
        public IDCardHolder[] EnumerateCardHolders(string userName, string password, string searchFirstName, string searchLastName) {
            return base.Channel.EnumerateCardHolders(userName, password, searchFirstName, searchLastName);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder[]> EnumerateCardHoldersAsync(string userName, string password, string searchFirstName, string searchLastName) {
            return base.Channel.EnumerateCardHoldersAsync(userName, password, searchFirstName, searchLastName);
        }
        
        public IDCardHolder[] EnumerateCardholdersByLastName(string username, string password, char lastNameFirstLetter, Nullable<int> pageSize, Nullable<int> pageNumber) {
            return base.Channel.EnumerateCardholdersByLastName(username, password, lastNameFirstLetter, pageSize, pageNumber);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder[]> EnumerateCardholdersByLastNameAsync(string username, string password, char lastNameFirstLetter, Nullable<int> pageSize, Nullable<int> pageNumber) {
            return base.Channel.EnumerateCardholdersByLastNameAsync(username, password, lastNameFirstLetter, pageSize, pageNumber);
        }
        
        public IDCardHolder[] SearchCardholders(string username, string password, string[] searchTerms, int pageSize, int pageNumber) {
            return base.Channel.SearchCardholders(username, password, searchTerms, pageSize, pageNumber);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder[]> SearchCardholdersAsync(string username, string password, string[] searchTerms, int pageSize, int pageNumber) {
            return base.Channel.SearchCardholdersAsync(username, password, searchTerms, pageSize, pageNumber);
        }
        
        public IDCardHolder CardHolderRead(string userName, string password, long cardHolderID) {
            return base.Channel.CardHolderRead(userName, password, cardHolderID);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder> CardHolderReadAsync(string userName, string password, long cardHolderID) {
            return base.Channel.CardHolderReadAsync(userName, password, cardHolderID);
        }
        
        public bool SaveRawCardholderPhoto(string userName, string password, ulong cardholderId, byte[] image, string imageName, bool writeToDataBase) {
            return base.Channel.SaveRawCardholderPhoto(userName, password, cardholderId, image, imageName, writeToDataBase);
        }
        
        public System.Threading.Tasks.Task<bool> SaveRawCardholderPhotoAsync(string userName, string password, ulong cardholderId, byte[] image, string imageName, bool writeToDataBase) {
            return base.Channel.SaveRawCardholderPhotoAsync(userName, password, cardholderId, image, imageName, writeToDataBase);
        }
        
        public IDAccessGroup[] EnumerateAccessGroups(string userName, string password, string containsString) {
            return base.Channel.EnumerateAccessGroups(userName, password, containsString);
        }
        
        public System.Threading.Tasks.Task<IDAccessGroup[]> EnumerateAccessGroupsAsync(string userName, string password, string containsString) {
            return base.Channel.EnumerateAccessGroupsAsync(userName, password, containsString);
        }
        
        public IDAccessGroup[] AccessGroupsPerCardHolder(string userName, string password, ulong cardHolderID, ulong cardNumber) {
            return base.Channel.AccessGroupsPerCardHolder(userName, password, cardHolderID, cardNumber);
        }
        
        public System.Threading.Tasks.Task<IDAccessGroup[]> AccessGroupsPerCardHolderAsync(string userName, string password, ulong cardHolderID, ulong cardNumber) {
            return base.Channel.AccessGroupsPerCardHolderAsync(userName, password, cardHolderID, cardNumber);
        }
        
        public bool AssignAccessGroups(string userName, string password, ulong cardNumber, int[] accessGroupIDs) {
            return base.Channel.AssignAccessGroups(userName, password, cardNumber, accessGroupIDs);
        }
        
        public System.Threading.Tasks.Task<bool> AssignAccessGroupsAsync(string userName, string password, ulong cardNumber, int[] accessGroupIDs) {
            return base.Channel.AssignAccessGroupsAsync(userName, password, cardNumber, accessGroupIDs);
        }
        
        public bool UnAssignAccessGroups(string userName, string password, ulong cardNumber, int[] accessGroupIDs) {
            return base.Channel.UnAssignAccessGroups(userName, password, cardNumber, accessGroupIDs);
        }
        
        public System.Threading.Tasks.Task<bool> UnAssignAccessGroupsAsync(string userName, string password, ulong cardNumber, int[] accessGroupIDs) {
            return base.Channel.UnAssignAccessGroupsAsync(userName, password, cardNumber, accessGroupIDs);
        }
        
        public byte[] RetrieveRawCardholderPhoto(string userName, string password, ulong cardholderId, bool fromDataBase) {
            return base.Channel.RetrieveRawCardholderPhoto(userName, password, cardholderId, fromDataBase);
        }
        
        public System.Threading.Tasks.Task<byte[]> RetrieveRawCardholderPhotoAsync(string userName, string password, ulong cardholderId, bool fromDataBase) {
            return base.Channel.RetrieveRawCardholderPhotoAsync(userName, password, cardholderId, fromDataBase);
        }
        
        public bool DeleteCardHolder(string userName, string password, ulong cardholderId) {
            return base.Channel.DeleteCardHolder(userName, password, cardholderId);
        }
        
        public System.Threading.Tasks.Task<bool> DeleteCardHolderAsync(string userName, string password, ulong cardholderId) {
            return base.Channel.DeleteCardHolderAsync(userName, password, cardholderId);
        }
        
        public bool SaveCardHolder(string userName, string password, ulong cardHolderID, string firstName, string middleInit, string lastName) {
            return base.Channel.SaveCardHolder(userName, password, cardHolderID, firstName, middleInit, lastName);
        }
        
        public System.Threading.Tasks.Task<bool> SaveCardHolderAsync(string userName, string password, ulong cardHolderID, string firstName, string middleInit, string lastName) {
            return base.Channel.SaveCardHolderAsync(userName, password, cardHolderID, firstName, middleInit, lastName);
        }
        
        public bool SaveCard(string userName, string password, ulong CardNumber, System.DateTime ActivationDate, System.DateTime ExpirationDate) {
            return base.Channel.SaveCard(userName, password, CardNumber, ActivationDate, ExpirationDate);
        }
        
        public System.Threading.Tasks.Task<bool> SaveCardAsync(string userName, string password, ulong CardNumber, System.DateTime ActivationDate, System.DateTime ExpirationDate) {
            return base.Channel.SaveCardAsync(userName, password, CardNumber, ActivationDate, ExpirationDate);
        }
        
        public IDCardHolder CreateCardholderEx(string userName, string password, IDCardHolder cardHolderData) {
            return base.Channel.CreateCardholderEx(userName, password, cardHolderData);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder> CreateCardholderExAsync(string userName, string password, IDCardHolder cardHolderData) {
            return base.Channel.CreateCardholderExAsync(userName, password, cardHolderData);
        }
        
        public IDCardHolder RetrieveCardholderByCardHolderID(string userName, string password, ulong cardHolderID) {
            return base.Channel.RetrieveCardholderByCardHolderID(userName, password, cardHolderID);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder> RetrieveCardholderByCardHolderIDAsync(string userName, string password, ulong cardHolderID) {
            return base.Channel.RetrieveCardholderByCardHolderIDAsync(userName, password, cardHolderID);
        }
        
        public bool SaveCardHolderEx(string userName, string password, IDCardHolder cardHolderData) {
            return base.Channel.SaveCardHolderEx(userName, password, cardHolderData);
        }
        
        public System.Threading.Tasks.Task<bool> SaveCardHolderExAsync(string userName, string password, IDCardHolder cardHolderData) {
            return base.Channel.SaveCardHolderExAsync(userName, password, cardHolderData);
        }
        
        public ulong RetrieveCardholderIDByCardNumber(string userName, string password, ulong cardNumber) {
            return base.Channel.RetrieveCardholderIDByCardNumber(userName, password, cardNumber);
        }
        
        public System.Threading.Tasks.Task<ulong> RetrieveCardholderIDByCardNumberAsync(string userName, string password, ulong cardNumber) {
            return base.Channel.RetrieveCardholderIDByCardNumberAsync(userName, password, cardNumber);
        }
        
        public short RetrieveBadgeTypeIDByDesc(string userName, string password, string desc) {
            return base.Channel.RetrieveBadgeTypeIDByDesc(userName, password, desc);
        }
        
        public System.Threading.Tasks.Task<short> RetrieveBadgeTypeIDByDescAsync(string userName, string password, string desc) {
            return base.Channel.RetrieveBadgeTypeIDByDescAsync(userName, password, desc);
        }
        
        public long AddCardForCardholderEx(string userName, string password, ulong cardholderId, long cardNumber, short accessGroupNumber, Nullable<System.DateTime> activationDate, Nullable<System.DateTime> expirationDate, Nullable<System.DateTime> issueDate, Nullable<short> badgeTypeID, bool isPrimary) {
            return base.Channel.AddCardForCardholderEx(userName, password, cardholderId, cardNumber, accessGroupNumber, activationDate, expirationDate, issueDate, badgeTypeID, isPrimary);
        }
        
        public System.Threading.Tasks.Task<long> AddCardForCardholderExAsync(string userName, string password, ulong cardholderId, long cardNumber, short accessGroupNumber, Nullable<System.DateTime> activationDate, Nullable<System.DateTime> expirationDate, Nullable<System.DateTime> issueDate, Nullable<short> badgeTypeID, bool isPrimary) {
            return base.Channel.AddCardForCardholderExAsync(userName, password, cardholderId, cardNumber, accessGroupNumber, activationDate, expirationDate, issueDate, badgeTypeID, isPrimary);
        }
        
        public bool AssignTempCardToCardHolder(string userName, string password, ulong CardHolderID, ulong CardNumber, System.DateTime ExpirationDate) {
            return base.Channel.AssignTempCardToCardHolder(userName, password, CardHolderID, CardNumber, ExpirationDate);
        }
        
        public System.Threading.Tasks.Task<bool> AssignTempCardToCardHolderAsync(string userName, string password, ulong CardHolderID, ulong CardNumber, System.DateTime ExpirationDate) {
            return base.Channel.AssignTempCardToCardHolderAsync(userName, password, CardHolderID, CardNumber, ExpirationDate);
        }
        
        public bool DeleteTempCardFromCardHolder(string userName, string password, ulong CardHolderID, ulong CardNumber) {
            return base.Channel.DeleteTempCardFromCardHolder(userName, password, CardHolderID, CardNumber);
        }
        
        public System.Threading.Tasks.Task<bool> DeleteTempCardFromCardHolderAsync(string userName, string password, ulong CardHolderID, ulong CardNumber) {
            return base.Channel.DeleteTempCardFromCardHolderAsync(userName, password, CardHolderID, CardNumber);
        }
        
        public IDCard RetrieveCard(string Username, string Password, ulong cardNumber) {
            return base.Channel.RetrieveCard(Username, Password, cardNumber);
        }
        
        public System.Threading.Tasks.Task<IDCard> RetrieveCardAsync(string Username, string Password, ulong cardNumber) {
            return base.Channel.RetrieveCardAsync(Username, Password, cardNumber);
        }
        
        public bool SaveAccessCard(string Username, string Password, IDCard cardData) {
            return base.Channel.SaveAccessCard(Username, Password, cardData);
        }
        
        public System.Threading.Tasks.Task<bool> SaveAccessCardAsync(string Username, string Password, IDCard cardData) {
            return base.Channel.SaveAccessCardAsync(Username, Password, cardData);
        }
        
        public bool SaveAccessCardEx(string Username, string Password, IDCard cardData) {
            return base.Channel.SaveAccessCardEx(Username, Password, cardData);
        }
        
        public System.Threading.Tasks.Task<bool> SaveAccessCardExAsync(string Username, string Password, IDCard cardData) {
            return base.Channel.SaveAccessCardExAsync(Username, Password, cardData);
        }
        
        public IDCardHolder RetrieveCardholderByEmployeeID(string Username, string Password, int employeeNum) {
            return base.Channel.RetrieveCardholderByEmployeeID(Username, Password, employeeNum);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder> RetrieveCardholderByEmployeeIDAsync(string Username, string Password, int employeeNum) {
            return base.Channel.RetrieveCardholderByEmployeeIDAsync(Username, Password, employeeNum);
        }
        
        public IDCardHolder RetrieveCardholderByEmployeeIDChar(string Username, string Password, string employeeNumChar) {
            return base.Channel.RetrieveCardholderByEmployeeIDChar(Username, Password, employeeNumChar);
        }
        
        public System.Threading.Tasks.Task<IDCardHolder> RetrieveCardholderByEmployeeIDCharAsync(string Username, string Password, string employeeNumChar) {
            return base.Channel.RetrieveCardholderByEmployeeIDCharAsync(Username, Password, employeeNumChar);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RetrieveCardholderPageResponse IPremiSysWcfService.RetrieveCardholderPage(RetrieveCardholderPageRequest request) {
            return base.Channel.RetrieveCardholderPage(request);
        }
        
        public IDCardHolder[] RetrieveCardholderPage(string Username, string Password, ulong startingIndex, out ulong lastCardHolderID) {
            RetrieveCardholderPageRequest inValue = new RetrieveCardholderPageRequest();
            inValue.Username = Username;
            inValue.Password = Password;
            inValue.startingIndex = startingIndex;
            RetrieveCardholderPageResponse retVal = ((IPremiSysWcfService)(this)).RetrieveCardholderPage(inValue);
            lastCardHolderID = retVal.lastCardHolderID;
            return retVal.RetrieveCardholderPageResult;
        }
        
        public System.Threading.Tasks.Task<RetrieveCardholderPageResponse> RetrieveCardholderPageAsync(RetrieveCardholderPageRequest request) {
            return base.Channel.RetrieveCardholderPageAsync(request);
        }
        
        public bool SaveImage(string Username, string Password, ulong cardholderId, byte[] image) {
            return base.Channel.SaveImage(Username, Password, cardholderId, image);
        }
        
        public System.Threading.Tasks.Task<bool> SaveImageAsync(string Username, string Password, ulong cardholderId, byte[] image) {
            return base.Channel.SaveImageAsync(Username, Password, cardholderId, image);
        }
        
        public bool SaveSignature(string username, string password, ulong cardholderId, byte[] image) {
            return base.Channel.SaveSignature(username, password, cardholderId, image);
        }
        
        public System.Threading.Tasks.Task<bool> SaveSignatureAsync(string username, string password, ulong cardholderId, byte[] image) {
            return base.Channel.SaveSignatureAsync(username, password, cardholderId, image);
        }
        
        public System.Data.DataSet RetrieveFullCardHolderDataByCardHolderId(string username, string password, ulong cardholderId) {
            return base.Channel.RetrieveFullCardHolderDataByCardHolderId(username, password, cardholderId);
        }
        
        public System.Threading.Tasks.Task<System.Data.DataSet> RetrieveFullCardHolderDataByCardHolderIdAsync(string username, string password, ulong cardholderId) {
            return base.Channel.RetrieveFullCardHolderDataByCardHolderIdAsync(username, password, cardholderId);
        }
        
        public bool SaveFullCardHolderData(string username, string password, System.Data.DataSet dataSet) {
            return base.Channel.SaveFullCardHolderData(username, password, dataSet);
        }
        
        public System.Threading.Tasks.Task<bool> SaveFullCardHolderDataAsync(string username, string password, System.Data.DataSet dataSet) {
            return base.Channel.SaveFullCardHolderDataAsync(username, password, dataSet);
        }
        
        public bool SaveCardholderTableData(string username, string password, System.Data.DataSet dataSet) {
            return base.Channel.SaveCardholderTableData(username, password, dataSet);
        }
        
        public System.Threading.Tasks.Task<bool> SaveCardholderTableDataAsync(string username, string password, System.Data.DataSet dataSet) {
            return base.Channel.SaveCardholderTableDataAsync(username, password, dataSet);
        }
        
        public System.Data.DataSet RetrieveDbSchemaInfo(string username, string password) {
            return base.Channel.RetrieveDbSchemaInfo(username, password);
        }
        
        public System.Threading.Tasks.Task<System.Data.DataSet> RetrieveDbSchemaInfoAsync(string username, string password) {
            return base.Channel.RetrieveDbSchemaInfoAsync(username, password);
        }
        
        public bool AddCardReaderAssignment(string username, string password, ulong cardNumber, short namespaceId, short acrId) {
            return base.Channel.AddCardReaderAssignment(username, password, cardNumber, namespaceId, acrId);
        }
        
        public System.Threading.Tasks.Task<bool> AddCardReaderAssignmentAsync(string username, string password, ulong cardNumber, short namespaceId, short acrId) {
            return base.Channel.AddCardReaderAssignmentAsync(username, password, cardNumber, namespaceId, acrId);
        }
        
        public bool DeleteCardReaderAssignment(string username, string password, ulong cardNumber, short namespaceId, short acrId) {
            return base.Channel.DeleteCardReaderAssignment(username, password, cardNumber, namespaceId, acrId);
        }
        
        public System.Threading.Tasks.Task<bool> DeleteCardReaderAssignmentAsync(string username, string password, ulong cardNumber, short namespaceId, short acrId) {
            return base.Channel.DeleteCardReaderAssignmentAsync(username, password, cardNumber, namespaceId, acrId);
        }
        
        public System.Tuple<short, short>[] ReadCardReaderAssignment(string username, string password, ulong cardNumber) {
            return base.Channel.ReadCardReaderAssignment(username, password, cardNumber);
        }
        
        public System.Threading.Tasks.Task<System.Tuple<short, short>[]> ReadCardReaderAssignmentAsync(string username, string password, ulong cardNumber) {
            return base.Channel.ReadCardReaderAssignmentAsync(username, password, cardNumber);
        }

        public IDAccessGroup[] ReadCardholderAccessGroups(string username, string password, long cardholderID) {
            return base.Channel.ReadCardholderAccessGroups(username, password, cardholderID);
        }

        public System.Threading.Tasks.Task<IDAccessGroup[]> ReadCardholderAccessGroupsAsync(string username, string password, long cardholderID) {
            return base.Channel.ReadCardholderAccessGroupsAsync(username, password, cardholderID);
        }
        
        public bool AddCardDeviceRights(string username, string password, long cardNumber, Node[] devices) {
            return base.Channel.AddCardDeviceRights(username, password, cardNumber, devices);
        }
        
        public System.Threading.Tasks.Task<bool> AddCardDeviceRightsAsync(string username, string password, long cardNumber, Node[] devices) {
            return base.Channel.AddCardDeviceRightsAsync(username, password, cardNumber, devices);
        }
        
        public bool RemoveCardDeviceRights(string username, string password, long cardNumber, Node[] devices) {
            return base.Channel.RemoveCardDeviceRights(username, password, cardNumber, devices);
        }
        
        public System.Threading.Tasks.Task<bool> RemoveCardDeviceRightsAsync(string username, string password, long cardNumber, Node[] devices) {
            return base.Channel.RemoveCardDeviceRightsAsync(username, password, cardNumber, devices);
        }
        
        public Node[] ReadCardholderDeviceRights(string username, string password, long cardholderID, Nullable<long> cardNumber) {
            return base.Channel.ReadCardholderDeviceRights(username, password, cardholderID, cardNumber);
        }
        
        public System.Threading.Tasks.Task<Node[]> ReadCardholderDeviceRightsAsync(string username, string password, long cardholderID, Nullable<long> cardNumber) {
            return base.Channel.ReadCardholderDeviceRightsAsync(username, password, cardholderID, cardNumber);
        }
        
        public long[] ReadCardholderCards(string username, string password, long cardholderID) {
            return base.Channel.ReadCardholderCards(username, password, cardholderID);
        }
        
        public System.Threading.Tasks.Task<long[]> ReadCardholderCardsAsync(string username, string password, long cardholderID) {
            return base.Channel.ReadCardholderCardsAsync(username, password, cardholderID);
        }
        
        public int GetLastUsedSiteCode(string username, string password) {
            return base.Channel.GetLastUsedSiteCode(username, password);
        }
        
        public System.Threading.Tasks.Task<int> GetLastUsedSiteCodeAsync(string username, string password) {
            return base.Channel.GetLastUsedSiteCodeAsync(username, password);
        }
        
        public int[] GetSiteCodes(string username, string password) {
            return base.Channel.GetSiteCodes(username, password);
        }
        
        public System.Threading.Tasks.Task<int[]> GetSiteCodesAsync(string username, string password) {
            return base.Channel.GetSiteCodesAsync(username, password);
        }
        
        public void DeleteCard(string username, string password, long cardNumber) {
            base.Channel.DeleteCard(username, password, cardNumber);
        }
        
        public System.Threading.Tasks.Task DeleteCardAsync(string username, string password, long cardNumber) {
            return base.Channel.DeleteCardAsync(username, password, cardNumber);
        }
        
        public System.Collections.Generic.Dictionary<string, long> GetCardholderGroupCounts(string username, string password) {
            return base.Channel.GetCardholderGroupCounts(username, password);
        }
        
        public System.Threading.Tasks.Task<System.Collections.Generic.Dictionary<string, long>> GetCardholderGroupCountsAsync(string username, string password) {
            return base.Channel.GetCardholderGroupCountsAsync(username, password);
        }
    }
}
