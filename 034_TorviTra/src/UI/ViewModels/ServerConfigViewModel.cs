/*
 * Backs a server connection settings form. It edits a ServerModel parsed from the configuration
 * XML, validates the fields through IDataErrorInfo, runs a login test on a BackgroundWorker and
 * hands back the updated configuration. Each field setter writes straight into the model and marks
 * it changed. Validation results go into _errors whenever the binding engine asks the indexer
 * about a column, but the messages stay hidden until DisableSuppressValidators runs. That happens
 * on the first Validate call or when a test is refused because of errors. GetDeviceConfig returns
 * XML only when no errors are recorded and reports whether a saved server was edited.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using System.Xml.Linq;
using TorviTra.RestClient;
using TorviTra.ElmebexAPI;
using TorviTra.Models;
using PluginSupport.Commands;
using PluginSupport.ViewModels;

namespace TorviTra.UI.ViewModels
{
    public class ServerConfigViewModel : NotifyPropertyChangedBase, IDataErrorInfo, IDisposable
    {
        #region Members: Explicit Variable Type

        private RelayCommand _testConnectionCommand;
        private bool _isTestConnectionProgress;
        
        private readonly ServerModel _model;
        private readonly BackgroundWorker _testConnectionBackgroundWorker = new BackgroundWorker();
        /// <summary>
        /// Maps a column name to its current message; holds at most one entry per column, and only
        /// for columns the indexer has checked.
        /// </summary>
        private readonly Dictionary<string, string> _errors = new Dictionary<string, string>();
        /// <summary>
        /// True until the user first tries to test or save, so a new form opens without error
        /// markers while errors are still being recorded.
        /// </summary>
        private bool _suppressValidators = true;

        #endregion


        #region Constructors

        public ServerConfigViewModel(XDocument serverConfig)
        {
            // If parsing fails the model may be left null, so a new model is used instead.
            if (serverConfig != null)
                ServerModel.TryParse(serverConfig.Root, out _model, out _);
            if (_model == null)
                _model = new ServerModel(true);


            _testConnectionBackgroundWorker.DoWork += TestConnectionBackgroundWorkerDoWork;
            _testConnectionBackgroundWorker.RunWorkerCompleted += TestConnectionBackgroundWorkerRunWorkerCompleted;
        }

        #endregion


        #region Public Properties

        public string HostOrIP
        {
            get => _model.HostOrIP;
            set
            {
                if (_model.HostOrIP != value)
                {
                    _model.HostOrIP = value;
                    // Every editable field marks the model changed, which GetDeviceConfig uses to
                    // decide refreshNeed.
                    _model.IsChanged = true;
                    OnPropertyChanged(nameof(HostOrIP));
                }
            }
        }
        public string Port
        {
            get => _model.Port;
            set
            {
                if (_model.Port != value)
                {
                    _model.Port = value;
                    _model.IsChanged = true;
                    OnPropertyChanged(nameof(Port));
                }
            }
        }
        public string UserName
        {
            get => _model.UserName;
            set
            {
                if (_model.UserName != value)
                {
                    _model.UserName = value;
                    _model.IsChanged = true;
                    OnPropertyChanged(nameof(UserName));
                }
            }
        }
        public string Password
        {
            get => _model.Password;
            set
            {
                if (_model.Password != value)
                {
                    _model.Password = value;
                    _model.IsChanged = true;
                    OnPropertyChanged(nameof(Password));
                }
            }
        }
        public bool EnableTls 
        { 
            get => _model.EnableTls;
            set 
            {
                if (_model.EnableTls != value)
                {
                    // Turning TLS off first clears IgnoreCertificateErrors through its setter, so
                    // that flag is never left set without TLS; turning TLS on leaves it as it is.
                    if (!value)
                        IgnoreCertificateErrors = false;


                    _model.EnableTls = value;
                    _model.IsChanged = true;
                    OnPropertyChanged(nameof(EnableTls));
                }
            }
        }
        public bool IgnoreCertificateErrors 
        { 
            get => _model.IgnoreCertificateErrors;
            set
            {
                if (_model.IgnoreCertificateErrors != value)
                {
                    _model.IgnoreCertificateErrors = value;
                    _model.IsChanged = true;
                    OnPropertyChanged(nameof(IgnoreCertificateErrors));
                }
            }
        }
        public string TestResult
        {
            get => _model.TestResult;
            set
            {
                // The test result is shown on the form but does not mark the model changed.
                if (value != _model.TestResult)
                {
                    _model.TestResult = value;
                    OnPropertyChanged(nameof(TestResult));
                }
            }
        }


        /// <summary>
        /// Derived from the worker's state, so the worker handlers raise its notification by hand.
        /// </summary>
        public bool IsTestConnectionEnabled => !_testConnectionBackgroundWorker.IsBusy;
        public bool IsTestConnectionProgress 
        { 
            get => _isTestConnectionProgress; 
            set
            {
                if (_isTestConnectionProgress != value)
                {
                    _isTestConnectionProgress = value;
                    OnPropertyChanged(nameof(IsTestConnectionProgress));
                }
            }
        }
        public ICommand TestConnectionCommand
        {
            get => _testConnectionCommand ?? (_testConnectionCommand = new RelayCommand(() =>
            {
                // A click while a test is running is ignored; when errors are recorded, the click
                // reveals the messages instead of testing.
                if (!_testConnectionBackgroundWorker.IsBusy)
                {
                    if (_errors.Count == 0)
                    {
                        _testConnectionBackgroundWorker.RunWorkerAsync();
                    }
                    else
                    {
                        DisableSuppressValidators();
                    }
                }
            }));
        }

        /// <summary>
        /// Reports one message, the first in the dictionary's enumeration, or null when nothing is
        /// recorded.
        /// </summary>
        public string Error => _errors != null && _errors.Count > 0 ? _errors.ToList()[0].Value : null;
        public string this[string columnName]
        {
            get
            {
                string rv = null;
                
                // The old entry is dropped first, so the Add below never meets a duplicate key and
                // a corrected field loses its error.
                _errors.Remove(columnName);

                if (columnName == "HostOrIP")
                {
                    if (string.IsNullOrEmpty(HostOrIP))
                    {
                        rv = "A host is required";
                    }
                }
                else if (columnName == "Port")
                {
                    // A blank port gets the range message. "70000" fails the range check, "abc"
                    // fails as non-numeric and "8080" passes. The accepted range of 0 to 65535
                    // fits the ushort.Parse used in the connection test.
                    if (string.IsNullOrWhiteSpace(Port))
                    {
                        rv = "Port value must be between 0 and 65535";
                    }
                    else
                    {
                        if (int.TryParse(Port, out var port))
                        {
                            if (port < 0 || port > 65535)
                                rv = "Port value must be between 0 and 65535";
                        }
                        else
                        {
                            rv = "Port value must be numeric";
                        }
                    }
                }
                else if (columnName == "UserName")
                {
                    // Password has no rule here, so it never gets an entry.
                    if (string.IsNullOrEmpty(UserName))
                    {
                        rv = "Username cannot be null or empty string";
                    }
                }


                if (!string.IsNullOrEmpty(rv))
                    _errors.Add(columnName, rv);


                // The error was recorded above, so a suppressed field still blocks testing and
                // saving even though no message is shown.
                if (_suppressValidators)
                    rv = null;


                return rv;
            }
        }

        public bool Validate(out string errorMessage)
        {
            var rv = true;
            errorMessage = string.Empty;


            if (_errors.Count > 0)
            {
                // Returns only the first recorded message, as Error does.
                errorMessage = _errors.ToList()[0].Value;
                rv = false;
            }


            // Runs whether or not validation passed, so any later failures are shown.
            DisableSuppressValidators();
            return rv;
        }

        #endregion


        #region Private Functions

        /// <summary>
        /// Turns on visible validation and raises change notifications for the four fields, so
        /// bindings query the indexer again and display any messages.
        /// </summary>
        private void DisableSuppressValidators()
        {
            _suppressValidators = false;
            OnPropertyChanged("HostOrIP");
            OnPropertyChanged("Port");
            OnPropertyChanged("UserName");
            OnPropertyChanged("Password");
        }

        #endregion


        #region Public Functions

        public XDocument GetDeviceConfig(out bool refreshNeed)
        {
            XDocument rv = null;
            refreshNeed = false;


            // Uses the errors already gathered by the indexer; a column that was never queried has
            // no entry and cannot fail here.
            if (Validate(out var _))
            {
                rv = _model.ToXmlDocument();


                // Editing a model loaded from existing XML sets refreshNeed; a model with IsNew
                // set never does, even after edits.
                if (_model.IsChanged && !_model.IsNew)
                    refreshNeed = true;
            }


            return rv;
        }
        #endregion


        #region IDisposable Implementation

        public void Dispose()
        {
            _testConnectionBackgroundWorker?.Dispose();
        }

        #endregion


        #region BackgroundWorker Event Handlers

        private void TestConnectionBackgroundWorkerRunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            IsTestConnectionProgress = false;
            OnPropertyChanged(nameof(IsTestConnectionEnabled));
        }

        private void TestConnectionBackgroundWorkerDoWork(object sender, DoWorkEventArgs e)
        {
            var apiWrapper = new ElmebexApiWrapper();
            // Runs on the worker thread, so these notifications are raised from it; the completion
            // handler clears the progress flag.
            IsTestConnectionProgress = true;
            OnPropertyChanged(nameof(IsTestConnectionEnabled));

            // Checked again because fields may have changed after the command started the worker.
            if (_errors.Count == 0)
            {
                TestResult = "Testing ...";
                // Builds the client from the current field values and stores it on the model,
                // replacing any earlier one; ushort.Parse expects a port that passed the indexer's
                // range check.
                _model.ApiClient = new ElmebexClient(HostOrIP, ushort.Parse(Port), UserName, Password, EnableTls, IgnoreCertificateErrors);

                var result = apiWrapper.TestLogin(_model, true);

                // Anything but success is reported the same way, with no detail of the failure.
                TestResult = result == Enums.ResultCode.ResultCode_Success ? "Connected Successfully" : "Failed To Connect";
            }
        }
        #endregion
    }
}
