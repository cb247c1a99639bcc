/*
 * Declares a download log taking headers, subheaders and per-item success or failure entries, with
 * events for log updates and added items.
 */
using System;

namespace TelmeVan.Access.Common.DownloadStatus
{
    public interface IDownloadLog
    {
        event EventHandler LogUpdated;
        event EventHandler<LogItemAddedEventArg> LogItemAdded;

        void AddHeader(string headerText);

        void AddSubHeader(string headerText);

        void WriteSuccess(String itemName);

        void WriteFailure(string itemName);
    }
}
