using System.Collections.Generic;
using System.ComponentModel;

namespace TelmeVan.Logging
{
    /// <summary>
    /// Log writes to the local sink and ServerLog writes to the peer sink. The one-argument Log
    /// sets neither category nor priority. Messages are marked as not localizable, so analyzers do
    /// not flag literal strings passed here.
    /// </summary>
    public interface ILogger
    {
        /// <summary>
        /// Writes a single message without setting a category or priority
        /// </summary>
        /// <param name="message">Message to publish</param>
        void Log([Localizable(false)] string message);

        /// <summary>
        /// Writes a message to the log sink
        /// </summary>
        /// <param name="message">Message to publish.</param>
        /// <param name="category">Category used to filter the log.</param>
        /// <param name="priority">Priority of the message.</param>
        void Log([Localizable(false)] string message, Category category, Priority priority);


        /// <summary>
        /// Writes a message to the peer log sink
        /// </summary>
        /// <param name="message">Log message</param>
        /// <param name="category">Log category</param>
        void ServerLog([Localizable(false)] string message, Category category);

        /// <summary>
        /// Writes a message to the peer log sink
        /// </summary>
        /// <param name="logProperties">Log properties</param>
        void ServerLog(List<KeyValuePair<string, string>> logProperties);
    }
}
