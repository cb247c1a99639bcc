#pragma warning disable 1591

namespace TelmeVan.APIClient.PhotoRecallAPI {
    [System.Diagnostics.DebuggerStepThrough()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class PhotoRecallAPIClient : System.ServiceModel.ClientBase<IPhotoRecallAPI>, IPhotoRecallAPI {
        public PhotoRecallAPIClient() {
        }
        
        public PhotoRecallAPIClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public PhotoRecallAPIClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public PhotoRecallAPIClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public PhotoRecallAPIClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public TelmeVan.Common.DataContracts.IDSite[] RetrieveHardwareTree() {
            return base.Channel.RetrieveHardwareTree();
        }
        
        public TelmeVan.Common.DataContracts.IDSite RetrieveHardwareTreeForSite(short SiteID) {
            return base.Channel.RetrieveHardwareTreeForSite(SiteID);
        }
        
        public TelmeVan.Common.DataContracts.IDCardHolderTransaction[] RetrieveCardHolderTransactions(int NumberOfTransactionsToGet) {
            return base.Channel.RetrieveCardHolderTransactions(NumberOfTransactionsToGet);
        }
        
        public TelmeVan.Common.DataContracts.IDCardHolderTransaction[] RetrieveCardHolderTransactionsHwFilter(short[] HardwareFilter, int NumberOfTransactionsToGet) {
            return base.Channel.RetrieveCardHolderTransactionsHwFilter(HardwareFilter, NumberOfTransactionsToGet);
        }
        
        public TelmeVan.Common.DataContracts.IDDataTable[] GetCardHoldersDatabaseSchema(bool IncludeOnlyDefaultTables) {
            return base.Channel.GetCardHoldersDatabaseSchema(IncludeOnlyDefaultTables);
        }
        
        public TelmeVan.Common.DataContracts.IDDataColumn[] GetColumnsForTable(string TableName) {
            return base.Channel.GetColumnsForTable(TableName);
        }
        
        public TelmeVan.Common.DataContracts.IDDataTable GetExtraInformationForCardHolderAndConfiguration(ulong TransactionID, short PhotoRecallConfigID) {
            return base.Channel.GetExtraInformationForCardHolderAndConfiguration(TransactionID, PhotoRecallConfigID);
        }
        
        public TelmeVan.Common.DataContracts.IDDataTable GetExtraInformationForCardHolder(TelmeVan.Common.DataContracts.IDAdditionalInformation[] SelectColumns, ulong TransactionID) {
            return base.Channel.GetExtraInformationForCardHolder(SelectColumns, TransactionID);
        }
        
        public TelmeVan.Common.DataContracts.IDAccessRights RetrieveCardholderAccessRights(ulong Cardholder_ID) {
            return base.Channel.RetrieveCardholderAccessRights(Cardholder_ID);
        }
        
        public TelmeVan.Common.DataContracts.IDTimeZone RetrieveTimeZone(short TimeZone_ID) {
            return base.Channel.RetrieveTimeZone(TimeZone_ID);
        }
        
        public TelmeVan.Common.DataContracts.IDTimeZoneInterval RetrieveTimeZoneInterval(short TimeZoneInterval_ID) {
            return base.Channel.RetrieveTimeZoneInterval(TimeZoneInterval_ID);
        }
        
        public TelmeVan.Common.DataContracts.IDTimeZoneMode RetrieveTimeZoneMode(short TimeZoneMode_ID) {
            return base.Channel.RetrieveTimeZoneMode(TimeZoneMode_ID);
        }
        
        public TelmeVan.Common.DataContracts.IDDoor RetrieveDoor(short Door_ID) {
            return base.Channel.RetrieveDoor(Door_ID);
        }
        
        public TelmeVan.Common.DataContracts.IDElevator RetrieveElevator(short Elevator_ID) {
            return base.Channel.RetrieveElevator(Elevator_ID);
        }
        
        public TelmeVan.Common.DataContracts.IDTimeZoneInterval[] RetrieveTimeZoneIntervals(short TimeZoneID) {
            return base.Channel.RetrieveTimeZoneIntervals(TimeZoneID);
        }
        
        public TelmeVan.Common.DataContracts.IDTransactionType[] RetrieveCardHolderTransactionTypes() {
            return base.Channel.RetrieveCardHolderTransactionTypes();
        }
        
        public TelmeVan.Common.DataContracts.IDPhotoRecallConfiguration RetrievePhotoRecallConfiguration(short nPhotoRecallID) {
            return base.Channel.RetrievePhotoRecallConfiguration(nPhotoRecallID);
        }
        
        public short StorePhotoRecallConfiguration(TelmeVan.Common.DataContracts.IDPhotoRecallConfiguration prConfig) {
            return base.Channel.StorePhotoRecallConfiguration(prConfig);
        }
        
        public byte[] RetrieveCardholderPhoto(out bool IsDefault, ulong CardHolderID, bool UseDefault) {
            return base.Channel.RetrieveCardholderPhoto(out IsDefault, CardHolderID, UseDefault);
        }
        
        public TelmeVan.Common.DataContracts.IDCardholderImageMap RetrieveCardholderPhotos(TelmeVan.Common.DataContracts.IDCardHolderTransaction[] cardholderTransactions) {
            return base.Channel.RetrieveCardholderPhotos(cardholderTransactions);
        }
        
        public bool PhotoRecallConfigExists(short photoRecallId) {
            return base.Channel.PhotoRecallConfigExists(photoRecallId);
        }
    }
}
#pragma warning restore 1591
