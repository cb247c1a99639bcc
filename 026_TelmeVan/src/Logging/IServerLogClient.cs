using System.Collections.Generic;

namespace TelmeVan.Logging
{
    /// <summary>
    /// Sends logs to a log server. Property keys are the fixed names listed on ServerLog, and
    /// values may be templates filled in on the server side, so the key names must match exactly.
    /// Connect takes a flag choosing whether a failure throws.
    /// </summary>
    public interface IServerLogClient
    {
        /// <summary>
        /// Sends the log's properties to the logging peer to be recorded on the log server
        /// </summary>
        /// <param name="logProperties">
        /// <para>[ key/value pair = complete (or template) named, constructed (or blank) value] </para>
        /// <para> 1.) "ApplicationId", "{application}" (only known by the logging client)</para>
        /// <para> 2.) "EventTimeStamp", "{timestamp}" (can be completed by client, or by server)</para>
        /// <para> 3.) "Category", "Category.Debug" (completed by client)</para>
        /// <para> 4.) "Priority", "Priority.Medium" (completed by client or server)</para>
        /// <para> 5.) "Severity", "Information" (completed by client or server)</para>
        /// <para> 6.) "ComputerName", "{machine}" (can be completed by client, or by server)</para>
        /// <para> 7.) "UserName", "{user}" (can be completed by client, or by server)</para>
        /// <para> 8.) "Message", "{message}" (completed by client)</para>
        /// </param>
        void ServerLog(List<KeyValuePair<string, string>> logProperties);

        /// <summary>
        /// Indicates whether the client is connected to the log server
        /// </summary>
        bool IsConnectRequired { get; }

        /// <summary>
        /// Connects the client to the log server.
        /// </summary>
        /// <param name="throwOnErr">Indicates whether to throw an exception</param>
        bool Connect(bool throwOnErr);
    }
}
