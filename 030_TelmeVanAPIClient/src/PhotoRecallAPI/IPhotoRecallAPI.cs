namespace TelmeVan.APIClient.PhotoRecallAPI {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="PhotoRecallAPI.IPhotoRecallAPI")]
    public interface IPhotoRecallAPI {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveHardwareTree", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveHardwareTreeResponse")]
        TelmeVan.Common.DataContracts.IDSite[] RetrieveHardwareTree();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveHardwareTreeForSite", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveHardwareTreeForSiteResponse")]
        TelmeVan.Common.DataContracts.IDSite RetrieveHardwareTreeForSite(short SiteID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveCardHolderTransactions", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveCardHolderTransactionsResponse")]
        TelmeVan.Common.DataContracts.IDCardHolderTransaction[] RetrieveCardHolderTransactions(int NumberOfTransactionsToGet);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveCardHolderTransactionsHwFilter", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveCardHolderTransactionsHwFilterResponse")]
        TelmeVan.Common.DataContracts.IDCardHolderTransaction[] RetrieveCardHolderTransactionsHwFilter(short[] HardwareFilter, int NumberOfTransactionsToGet);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/GetCardHoldersDatabaseSchema", ReplyAction="http://tempuri.org/IPhotoRecallAPI/GetCardHoldersDatabaseSchemaResponse")]
        TelmeVan.Common.DataContracts.IDDataTable[] GetCardHoldersDatabaseSchema(bool IncludeOnlyDefaultTables);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/GetColumnsForTable", ReplyAction="http://tempuri.org/IPhotoRecallAPI/GetColumnsForTableResponse")]
        TelmeVan.Common.DataContracts.IDDataColumn[] GetColumnsForTable(string TableName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/GetExtraInformationForCardHolderAndConfiguration", ReplyAction="http://tempuri.org/IPhotoRecallAPI/GetExtraInformationForCardHolderAndConfigurationRes" +
            "ponse")]
        TelmeVan.Common.DataContracts.IDDataTable GetExtraInformationForCardHolderAndConfiguration(ulong TransactionID, short PhotoRecallConfigID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/GetExtraInformationForCardHolder", ReplyAction="http://tempuri.org/IPhotoRecallAPI/GetExtraInformationForCardHolderResponse")]
        TelmeVan.Common.DataContracts.IDDataTable GetExtraInformationForCardHolder(TelmeVan.Common.DataContracts.IDAdditionalInformation[] SelectColumns, ulong TransactionID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveCardholderAccessRights", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveCardholderAccessRightsResponse")]
        TelmeVan.Common.DataContracts.IDAccessRights RetrieveCardholderAccessRights(ulong Cardholder_ID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveTimeZone", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveTimeZoneResponse")]
        TelmeVan.Common.DataContracts.IDTimeZone RetrieveTimeZone(short TimeZone_ID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveTimeZoneInterval", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveTimeZoneIntervalResponse")]
        TelmeVan.Common.DataContracts.IDTimeZoneInterval RetrieveTimeZoneInterval(short TimeZoneInterval_ID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveTimeZoneMode", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveTimeZoneModeResponse")]
        TelmeVan.Common.DataContracts.IDTimeZoneMode RetrieveTimeZoneMode(short TimeZoneMode_ID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveDoor", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveDoorResponse")]
        TelmeVan.Common.DataContracts.IDDoor RetrieveDoor(short Door_ID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveElevator", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveElevatorResponse")]
        TelmeVan.Common.DataContracts.IDElevator RetrieveElevator(short Elevator_ID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveTimeZoneIntervals", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveTimeZoneIntervalsResponse")]
        TelmeVan.Common.DataContracts.IDTimeZoneInterval[] RetrieveTimeZoneIntervals(short TimeZoneID);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IPhotoRecallAPI/RetrieveCardHolderTransactionTypes", ReplyAction = "http://tempuri.org/IPhotoRecallAPI/RetrieveCardHolderTransactionTypesResponse")]
        TelmeVan.Common.DataContracts.IDTransactionType[] RetrieveCardHolderTransactionTypes();

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrievePhotoRecallConfiguration", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrievePhotoRecallConfigurationResponse")]
        TelmeVan.Common.DataContracts.IDPhotoRecallConfiguration RetrievePhotoRecallConfiguration(short nPhotoRecallID);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/StorePhotoRecallConfiguration", ReplyAction="http://tempuri.org/IPhotoRecallAPI/StorePhotoRecallConfigurationResponse")]
        short StorePhotoRecallConfiguration(TelmeVan.Common.DataContracts.IDPhotoRecallConfiguration prConfig);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveCardholderPhoto", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveCardholderPhotoResponse")]
        byte[] RetrieveCardholderPhoto(out bool IsDefault, ulong CardHolderID, bool UseDefault);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/RetrieveCardholderPhotos", ReplyAction="http://tempuri.org/IPhotoRecallAPI/RetrieveCardholderPhotosResponse")]
        TelmeVan.Common.DataContracts.IDCardholderImageMap RetrieveCardholderPhotos(TelmeVan.Common.DataContracts.IDCardHolderTransaction[] cardholderTransactions);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IPhotoRecallAPI/PhotoRecallConfigExists", ReplyAction="http://tempuri.org/IPhotoRecallAPI/PhotoRecallConfigExistsResponse")]
        bool PhotoRecallConfigExists(short photoRecallId);
    }
}
