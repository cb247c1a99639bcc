using System;

namespace TelmeVan.PluginManager.Objects
{
    /// <summary>A transaction of the client's transaction windows, as it is handed to a plug-in's action.</summary>
    public class PluginTransactionDetails
    {
        public DateTime TransactionTime { get; set; }
        public DateTime GmtTime { get; set; }
        public DateTime RecordTime { get; set; }
        public long CardNumber { get; set; }
        public string CardholderName { get; set; }
        public string Site { get; set; }
        public string Channel { get; set; }
        public string Controller { get; set; }
        public string Point { get; set; }
        public string TransactionType { get; set; }
        public string TransactionCodeDescription { get; set; }
    }
}
