/*
 * Backs a server connection settings form. Its properties read and write a ServerModel, either
 * parsed from XML or newly created, and mark it changed; IDataErrorInfo checks the host, user name
 * and password. Errors are recorded but their messages stay hidden until a connection test or
 * Validate is attempted, which lifts suppression and re-notifies the fields. A connection test
 * runs TestLogin on a BackgroundWorker and reports progress and outcome through bound properties.
 * GetDeviceConfig returns the model as XML only when no errors are recorded, and tells the caller
 * whether a refresh is needed.
 */
using MilestonePlugin.Enums;
using MilestonePlugin.Models;
using PluginSupport.Commands;
using PluginSupport.ViewModels;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Input;
using System.Xml.Linq;

namespace MilestonePlugin.UI.ViewModels
{
    public class ServerConfigViewModel : NotifyPropertyChangedBase, IDataErrorInfo, IDisposable
    {
        private RelayCommand _testConnectionCommand;
        private BackgroundWorker _testConnectionBackgroundWorker = new BackgroundWorker();
        private bool _isTestConnectionProgress;
        private readonly ServerModel _model;
        /// <summary>
        /// Maps a field name to its message for each field that failed its last check. Only the
        /// indexer fills it, so it reflects whichever fields bindings last asked about.
        /// </summary>
        private Dictionary<string, string> Errors = new Dictionary<string, string>();
        /// <summary>
        /// While true, the indexer still records errors but returns null, so the form opens without
        /// error marks; DisableSuppressValidators turns it off for the rest of the object's life.
        /// </summary>
        private bool _suppressValidators = true;
        public ServerConfigViewModel(XDocument serverConfig)
        {
            // Existing XML configuration
            if (serverConfig != null)
            {
                string errMessage;
                // If parsing fails, a new configuration is used so the property getters have a model.
                ServerModel.TryParse(serverConfig.Root, out _model, out errMessage);
                if (_model == null)
                {
                    _model = new ServerModel(true);
                }
            }
            else
            {
                // No XML configuration exists yet - create one
                _model = new ServerModel(true);
            }

            // The handlers are attached once here; the command starts the worker only when it is
            // idle.
            _testConnectionBackgroundWorker.DoWork += TestConnectionBackgroundWorkerDoWork;
            _testConnectionBackgroundWorker.RunWorkerCompleted += TestConnectionBackgroundWorkerRunWorkerCompleted;
        }

        /// <summary>
        /// Each field setter writes through to the model and sets IsChanged, which GetDeviceConfig
        /// uses to decide on a refresh; TestResult does not set it.
        /// </summary>
        public string HostOrIP
        {
            get { return _model.HostOrIP; }
            set
            {
                if (_model.HostOrIP != value)
                {
                    _model.HostOrIP = value;
                    _model.IsChanged = true;
                    OnPropertyChanged("HostOrIP");
                }
            }
        }
        public string Port
        {
            get { return _model.Port; }
            set
            {
                if (_model.Port != value)
                {
                    _model.Port = value;
                    _model.IsChanged = true;
                    OnPropertyChanged("Port");
                }
            }
        }
        public string ServerID
        {
            get { return _model.ServerID; }
            set
            {
                if (_model.ServerID != value)
                {
                    _model.ServerID = value;
                    _model.IsChanged = true;
                    OnPropertyChanged("ServerID");
                }
            }
        }
        public string UserName
        {
            get { return _model.UserName; }
            set
            {
                if (_model.UserName != value)
                {
                    _model.UserName = value;
                    _model.IsChanged = true;
                    OnPropertyChanged("UserName");
                }
            }
        }
        public string Password
        {
            get { return _model.Password; }
            set
            {
                if (_model.Password != value)
                {
                    _model.Password = value;
                    _model.IsChanged = true;
                    OnPropertyChanged("Password");
                }
            }
        }
        public string TestResult
        {
            get { return _model.TestResult; }
            set
            {
                if (!Equals(value, _model.TestResult))
                {
                    _model.TestResult = value;
                    OnPropertyChanged("TestResult");
                }
            }
        }

        /// <summary>
        /// Computed from the worker rather than stored, so nothing raises its change automatically;
        /// the DoWork and completion handlers notify it by hand.
        /// </summary>
        public bool IsTestConnectionEnabled
        {
            get { return !_testConnectionBackgroundWorker.IsBusy; }
        }
        public bool IsTestConnectionProgress
        {
            get { return _isTestConnectionProgress; }
            set
            {
                if (_isTestConnectionProgress != value)
                {
                    _isTestConnectionProgress = value;
                    OnPropertyChanged("IsTestConnectionProgress");
                }
            }
        }

        /// <summary>
        /// Ignores presses while a test is running, because starting a busy BackgroundWorker
        /// throws. When errors are recorded, it starts no test and instead reveals the hidden
        /// validation messages.
        /// </summary>
        public ICommand TestConnectionCommand
        {
            get
            {
                return _testConnectionCommand ?? (_testConnectionCommand = new RelayCommand(() =>
                {
                    if (!_testConnectionBackgroundWorker.IsBusy)
                    {
                        if (Errors.Count == 0)
                        { _testConnectionBackgroundWorker.RunWorkerAsync(); }
                        else
                        { DisableSuppressValidators(); }
                    }
                }));
            }
        }

        /// <summary>
        /// Reports only the first recorded message in the dictionary's enumeration order, or null
        /// when none is recorded.
        /// </summary>
        public string Error
        {
            get
            {
                string message = null;
                if (Errors != null && Errors.Count > 0)
                {
                    message = new List<KeyValuePair<string, string>>(Errors)[0].Value;
                }
                return message;
            }
        }
        /// <summary>
        /// Each call first drops the column's old entry, so a corrected field leaves Errors. Only
        /// HostOrIP, UserName and Password are checked; other columns always return null. For
        /// example, an empty UserName adds its message, but while suppression is on the caller
        /// still gets null.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                string message = null;
                Errors.Remove(columnName);
                if (columnName == "HostOrIP")
                {
                    if (String.IsNullOrEmpty(HostOrIP))
                    { message = "A host is required"; }
                }
                else if (columnName == "UserName")
                {
                    if (String.IsNullOrEmpty(UserName))
                    { message = "Username cannot be null or empty string"; }
                }
                else if (columnName == "Password")
                {
                    if (String.IsNullOrEmpty(Password))
                    { message = "Password cannot be null or empty string"; }
                }

                if (!String.IsNullOrEmpty(message))
                {
                    Errors.Add(columnName, message);
                }

                if (_suppressValidators)
                { message = null; }
                return message;
            }
        }

        /// <summary>
        /// Checks only what Errors already holds and does not re-run the indexer; in either outcome
        /// it lifts suppression so the form shows its messages.
        /// </summary>
        public bool Validate(out string errormessage)
        {
            bool validated = true;
            errormessage = string.Empty;
            if (Errors.Count > 0)
            {
                errormessage = new List<KeyValuePair<string, string>>(Errors)[0].Value;
                validated = false;
            }
            DisableSuppressValidators();
            return validated;
        }

        /// <summary>
        /// Raising change notices for the fields makes the bindings query the indexer again, this
        /// time without suppression.
        /// </summary>
        private void DisableSuppressValidators()
        {
            _suppressValidators = false;
            OnPropertyChanged("HostOrIP");
            OnPropertyChanged("Port");
            OnPropertyChanged("UserName");
            OnPropertyChanged("Password");
        }

        /// <summary>
        /// Returns null and leaves refreshNeed false when validation fails. A new configuration
        /// never asks for a refresh, even after edits.
        /// </summary>
        public XDocument GetDeviceConfig(out bool refreshNeed)
        {
            XDocument device = null;
            refreshNeed = false;
            string errormessage;
            if ((Validate(out errormessage)))
            {
                device = _model.ToXmlDocument();

                // refresh for changed an non-new configuration
                if (_model.IsChanged && !_model.IsNew)
                {
                    refreshNeed = true;
                }
            }
            return device;
        }

        public void Dispose()
        {
            if (_testConnectionBackgroundWorker != null)
            {
                _testConnectionBackgroundWorker.Dispose();
            }
        }

        /// <summary>
        /// By this point the worker reports not busy, so re-notifying IsTestConnectionEnabled
        /// enables the command again.
        /// </summary>
        private void TestConnectionBackgroundWorkerRunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            IsTestConnectionProgress = false;
            OnPropertyChanged("IsTestConnectionEnabled");
        }

        /// <summary>
        /// Runs on a worker thread, so these property changes are raised off the thread that
        /// started the test. Errors is checked again here, and any result other than success is
        /// reported as a failure.
        /// </summary>
        private void TestConnectionBackgroundWorkerDoWork(object sender, DoWorkEventArgs e)
        {
            var apiWrapper = new MilestoneApiWrapper();
            IsTestConnectionProgress = true;
            OnPropertyChanged("IsTestConnectionEnabled");
            if (Errors.Count == 0)
            {
                TestResult = "Testing ...";
                var resultCode = apiWrapper.TestLogin(_model);
                if (resultCode == ResultCode.ResultCode_Success)
                {
                    TestResult = "Connected Successfully";
                }
                else
                {
                    TestResult = "Failed To Connect";
                }
            }
        }
    }
}
