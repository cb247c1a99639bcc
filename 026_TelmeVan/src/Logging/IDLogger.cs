namespace TelmeVan.Logging
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Reflection;
    using System.Resources;
    using System.Security.Principal;
    using System.Threading;

    using TelmeVan.Premisys;

    using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
    using Microsoft.Practices.EnterpriseLibrary.Logging;

    /// <summary>
    /// Contains methods for writing Log messages.
    /// </summary>
    public class IDLogger : ILogger
    {
        /// <summary>
        /// Created lazily by ServerLogClient. It stays null when creation fails, and creation is
        /// tried again on the next access.
        /// </summary>
        private IServerLogClient _serverLogClient;
        /// <summary>
        /// Null until first read. After that the config value is kept for the life of this
        /// instance, so later config edits are not seen.
        /// </summary>
        private bool? _serverLoggingEnabled;

        /// <summary>
        /// This method is obsolete as it doesn't provide any means to categorize log messages.
        /// Log writes log messages without priority and flags them as if there was no error or
        /// warning.
        /// </summary>
        public void Log(string message)
        {
            // Any failure, including one from a Trace listener, is rethrown as LoggingException.
            // The original message and stack trace are carried only as text.
            try
            {
                Trace.WriteLine(message);
                LogEntry logEnt = new LogEntry();
                ResourceManager rm = new ResourceManager("TelmeVan.Logging.LoggingRes", Assembly.GetExecutingAssembly());
                logEnt.Message = message;
                // Fixed priority 5 and no category, so entries from this overload cannot be told
                // apart by category or priority.
                logEnt.Priority = 5;
                logEnt.Title = rm.GetString("BasicTitle");
                Logger.Write(logEnt);
            }
            catch (Exception ex)
            {
                ResourceManager rm = new ResourceManager("TelmeVan.Logging.LoggingRes", Assembly.GetExecutingAssembly());
                throw new LoggingException(rm.GetString("LogError") + Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace);
            }
        }

        /// <summary>
        /// This method replaces Log
        /// Logging Exceptions - we do not throw new exceptions for exceptions thrown by the Logger class because we already checked the correct argument values. 
        /// Therefore there is nor reason that Logger will throw exception (Logger catches some exceptions and reports them throught InternalLogger class.) 
        /// If we need log information about exceptions within the Logger then use InternalLogger.
        /// </summary>
        public void Log(string message, Category category, Priority priority)
        {
            try
            {
                ResourceManager rm = new ResourceManager("TelmeVan.Logging.LoggingRes", Assembly.GetExecutingAssembly());
                LogEntry logEnt = new LogEntry();
                // The enum name becomes the Enterprise Library category name. That is the name a
                // configured category source must match for the entry to be routed.
                logEnt.Categories.Add(category.ToString());
                logEnt.Message = message;
                logEnt.Priority = (int)priority;
                logEnt.Title = rm.GetString("AdvancedTitle");
                Logger.Write(logEnt);
            }
            catch (Exception ex)
            {
                ResourceManager rm = new ResourceManager("TelmeVan.Logging.LoggingRes", Assembly.GetExecutingAssembly());
                throw new LoggingException(rm.GetString("LogError") + Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace);
            }
        }

        /// <summary>
        /// Gets an IServerLogClient instance from AccessServer.
        /// </summary>
        [Localizable(false)]
        private IServerLogClient ServerLogClient
        {
            get
            {
                try
                {
                    // Created by assembly and type name through Activator. The cast throws if the
                    // type does not implement IServerLogClient, and that exception is logged
                    // below.
                    if (_serverLogClient == null)
                    {
                        _serverLogClient = (IServerLogClient)Activator.CreateInstance("TelmeVan.Access.Common", "TelmeVan.Access.Common.Clients.AccessSystemManagerClient").Unwrap();
                    }
                }
                catch (Exception ex)
                {
                    string msg = "The ServerLogClient method throws exception:" + ex.Message;
                    Trace.Write(msg);
                    // After a failure the property returns null, so every caller must check for
                    // null.
                    Log(msg);
                }

                return _serverLogClient;
            }
        }

        /// <summary>
        /// Returns true if ServerLoggingEnabled key is set to 'true' in premisys.exe.config file. Default value is false.
        /// </summary>
        private bool ServerLoggingEnabled
        {
            get
            {
                if (!_serverLoggingEnabled.HasValue)
                {
                    bool isEnabled = false;
                    // A missing or unparsable value leaves isEnabled false. "true" in any letter
                    // case enables it.
                    bool.TryParse(ConfigValue.ReadValue("ServerLoggingEnabled", "False"), out isEnabled);
                    _serverLoggingEnabled = isEnabled;
                }

                return (bool)_serverLoggingEnabled;
            }
        }

        /// <summary>
        /// This method sends passed log properties to server asynchronously.
        /// Server receives log messages with date, machine, user and login properties.
        /// </summary>
        [Localizable(false)]
        public void ServerLog(string message, Category category)
        {
            if (ServerLoggingEnabled)
            {
                // Runs on a thread-pool thread, so the caller never waits for the connect or the
                // server call, and no result or error comes back to the caller.
                ThreadPool.QueueUserWorkItem(subscriber =>
                {
                    try
                    {
                        // The getter may create the client here. The field is then used directly,
                        // relying on the getter having just set it.
                        if (ServerLogClient != null)
                        {
                            // Connects only when the client reports it must, so messages do not
                            // each open a new connection.
                            if (_serverLogClient.IsConnectRequired)
                            {
                                _serverLogClient.Connect(false);
                            }

                            // Six keys in a fixed order. TIMESTAMP holds local time in both the
                            // culture's "G" pattern and the "r" pattern.
                            List<KeyValuePair<string, string>> logProperties = new List<KeyValuePair<string, string>>();

                            // Date
                            logProperties.Add(new KeyValuePair<string, string>("TIMESTAMP", string.Format("{0} ({1})", DateTime.Now.ToString("G"), DateTime.Now.ToString("r"))));

                            // Machine
                            logProperties.Add(new KeyValuePair<string, string>("MACHINE", Environment.MachineName));

                            // Windows user name
                            logProperties.Add(new KeyValuePair<string, string>("USER", WindowsIdentity.GetCurrent().Name));

                            // TelmeVan login username
                            logProperties.Add(new KeyValuePair<string, string>("LOGIN", global::TelmeVan.AppContext.One.Settings.Username));

                            // Category
                            logProperties.Add(new KeyValuePair<string, string>("CATEGORY", category.ToString()));

                            // Message
                            logProperties.Add(new KeyValuePair<string, string>("MESSAGE", message));

                            _serverLogClient.ServerLog(logProperties);
                        }
                    }
                    catch (Exception ex)
                    {
                        // An unhandled exception on a pool thread ends the process, so failures
                        // are caught here and go only to the local log.
                        Log(ex.Message);
                    }
                });
            }
        }

        /// <summary>
        /// This method sends passed log properties to server.
        /// </summary>
        public void ServerLog(List<KeyValuePair<string,string>> logProperties)
        {
            // Writes the properties locally under the ServerLog category and does not contact the
            // server. A duplicate key makes ExtendedProperties.Add throw, which is rethrown as
            // LoggingException.
            try
            {
                LogEntry LogEnt = new LogEntry();
                LogEnt.Categories.Add(Category.ServerLog.ToString());
                LogEnt.Priority = 5;

                // Add each log property into extended properties of LogEntry
                logProperties.ForEach(p =>
                {
                    LogEnt.ExtendedProperties.Add(p.Key, p.Value);
                });
                Logger.Write(LogEnt);
            }
            catch (Exception ex)
            {
                ResourceManager rm = new ResourceManager("TelmeVan.Logging.LoggingRes", Assembly.GetExecutingAssembly());
                throw new LoggingException(rm.GetString("LogError") + Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace);
            }
        }
    }
}
