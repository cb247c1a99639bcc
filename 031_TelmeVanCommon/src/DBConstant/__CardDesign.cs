/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Collects the database names for card designs: the CardDesign table, seventeen procedure
    /// names, twenty parameter names and twenty-one result column names. Procedure names follow two
    /// patterns, ID_CardDesign… and ID_Get…, and some cover card stock and back-of-card data as
    /// well as the design itself.
    /// </summary>
    public class __CardDesign
    {
        #region Retrieve Data
        public const string TableCardDesign = "CardDesign";
        public const string SPLookupCardDesign = "ID_CardDesignLookup";

        public const string SPDeleteCardDesign = "ID_CardDesignsDelete";
        public const string SPReadCardDesign = "ID_CardDesignRead";
        public const string SPReadCardDesignBack = "ID_CardDesignReadBack";
        public const string SPSaveCardDesign = "ID_CardDesignSave";
        /// <summary>
        /// SPReadCardDesignAll and SPGetAllCardNames hold the same string, so both name one
        /// procedure. Changing only one of them makes the two point to different procedures.
        /// </summary>
        public const string SPReadCardDesignAll = "ID_GetAllCardNames";
        public const string SPReadCardStockByName = "ID_GetCardStockByName";
        public const string SPCardStockIDRead = "ID_CardStockIDRead";
        public const string SPExistsCardDesignByName = "ID_CardDesignExists";
        public const string SPSaveCard = "ID_SaveCard";
        public const string SPReadCardDesignBackCardData = "ID_GetBackCardData";
        public const string SPReadCardDesignAllBackCards = "ID_GetAllBacks";
        public const string SPReadCardDesignByName = "ID_GetCardLayoutByName";
        public const string SPReadCardDesignById = "ID_GetCardLayoutByID";
        public const string SPGetAllCards = "ID_GetAllCards";
        public const string SPGetAllCardNames = "ID_GetAllCardNames";
        public const string SPGetCardLayoutMetaDataById = "ID_GetCardLayoutMetaDataByID";
        #region Parameter
        public const string SPParamCardDesignID = "@CardDesign_ID";
        public const string SPParamCardTemplateID = "@Card_Def_ID";
        public const string SPParamCardTypeID = "@CardType_ID";
        public const string SPParamPrinterID = "@Printer_ID";
        public const string SPParamEncoderTypeID = "@EncoderType_ID";
        public const string SPParamName = "@Name";
        public const string SPParamCardDesignData = "@CardDesignData";
        public const string SPParamIdentity = "@Identity";
        public const string SPParamCardName = "@Card_Name";
        public const string SPParamCardType = "@Card_Type";
        public const string SPParamCardData = "@Card_Data";
        public const string SPParamCardStock = "@Card_Stock";
        public const string SPParamPrinter = "@Printer";
        public const string SPParamPrinterType = "@PrinterType";
        public const string SPParamRotate = "@Rotate";
        public const string SPParamTrack1 = "@Track1";
        public const string SPParamTrack2 = "@Track2";
        public const string SPParamTrack3 = "@Track3";
        public const string SPParamRelatedID = "@Related_ID";
        public const string SPParamBarcodeSettings = "@BarcodeSettings";
        #endregion
        #region Column Names
              public const string ColumnCardDesignID = "CardDesign_ID";
              public const string ColumnCardTemplateID = "Card_Def_ID";
              public const string ColumnCardTypeID = "CardType_ID";
              public const string ColumnPrinterID = "Printer_ID";
              public const string ColumnEncoderTypeID = "EncoderType_ID";
              public const string ColumnName = "Name";
              public const string ColumnCardDesignData = "CardDesignData";
              public const string ColumnRotate = "Rotate";
              public const string ColumnRelatedID = "Related_ID";
              public const string ColumnCardName = "Card_Name";
              public const string ColumnCardData = "Card_Data";
              public const string ColumnPrinterType = "PrinterType";
              public const string ColumnPrinter = "Printer";
              /// <summary>
              /// Card_ID is the only column here without a matching parameter.
              /// </summary>
              public const string ColumnCardID = "Card_ID";
              public const string ColumnCardStock = "Card_Stock";
              public const string ColumnCardType = "Card_Type";
              public const string ColumnTrack1 = "Track1";
              public const string ColumnTrack2 = "Track2";
              public const string ColumnTrack3 = "Track3";
              /// <summary>
              /// ColumnCardDefID and ColumnCardTemplateID hold the same string, so reading a row by
              /// either one gives the same value.
              /// </summary>
              public const string ColumnCardDefID = "Card_Def_ID";
              public const string ColumnBarcodeSettings = "BarcodeSettings";

              #endregion


        #endregion
    }

}
