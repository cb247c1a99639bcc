/*
 * An immutable, serializable record of one log entry (a numeric type, its text and an id), all set
 * once by the constructor.
 */
using System;

namespace TelmeVan.Access.Common.DownloadStatus
{
    [Serializable]
    public class BriefLogItem
    {
        public int LogItemType { get; private set; }
        public string Item { get; private set; }
        public long Id { get; private set; } 

        public BriefLogItem(int logItemType, string logItem, long id)
        {
            LogItemType = logItemType;
            Item = logItem;
            Id = id;
        }
    }
}
