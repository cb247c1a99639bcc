/*
 * Event data for a newly added log entry. Each instance takes the next id from the shared
 * ItemIdGenerator when it is built, so ids rise in creation order.
 */
using System;

namespace TelmeVan.Access.Common.DownloadStatus
{
    public class LogItemAddedEventArg : EventArgs
    {
        public LogItemTypes LogItemType { get; private set; }
        public string LogItem { get; private set; }
        public long Id { get; private set; } 
        public LogItemAddedEventArg( LogItemTypes logItemType, string logItem)
        {
            LogItemType = logItemType;
            LogItem = logItem;
            Id = ItemIdGenerator.Instance.RenerateId();
        }
    }
}
