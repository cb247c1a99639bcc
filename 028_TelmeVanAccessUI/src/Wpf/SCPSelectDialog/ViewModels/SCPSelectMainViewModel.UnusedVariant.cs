/*
 * Drives a WPF dialog that selects controllers and downloads to them, switching its displayed
 * child between a controller selection view model and a download log view model. Each constructor
 * builds an SCPSelectMainModel from a link node, an SCP list or an ID list, then wires the
 * children, whose close requests pass up to this view model. A Download event from the selection
 * view checks demo mode and asks for confirmation when the model needs a reset, then runs
 * Model.Download on a BackgroundWorker. On completion the dialog lists offline controllers and
 * queues a time zone refresh for the online ones on the MDI main form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;

using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Views;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels
{
    public class SCPSelectMainViewModel : ViewModelBase
    {
        #region Members

        // The selection screen controller's ViewModel
        private ControllersSelectViewModel _controllersSelectViewModel;

        // The download/upload to reader ViewModel
        private DownloadLogViewModel _downloadLogViewModel;

        // The currently set Child ViewModel
        private ViewModelBase _currentViewModel = null;

        /// <summary>
        /// Runs Model.Download off the calling thread so the dialog stays responsive.
        /// </summary>
        private BackgroundWorker _backgroundWorker = new BackgroundWorker();
        /// <summary>
        /// Holds the cursor that was in effect before a download so RunWorkerCompleted can restore
        /// it.
        /// </summary>
        private Cursor tmpCursor = null;

        #endregion 

        #region cCtor, dCtor
        public SCPSelectMainViewModel(LinkNode node, bool isDemo) : base(null)
        {
            // Model is assigned before InitChildViewModels because both child view models are
            // built from it.
            Model = new SCPSelectMainModel(node, isDemo);
            InitChildViewModels();
        }
        public SCPSelectMainViewModel(List<SCP> controllers, bool isDemo) : base(null)
        {
            Model = new SCPSelectMainModel(controllers, isDemo);
            InitChildViewModels();
        }
        public SCPSelectMainViewModel(List<int> scpIds, bool isDemo) : base(null)
        {
            Model = new SCPSelectMainModel(scpIds, isDemo);
            InitChildViewModels();
        }
        #endregion cCtor, dCtor

        #region Event Handlers

        void ViewModel_RequestClose(object sender, EventArgs e)
        {
            OnRequestClose();
        }

        void ControllersSelectViewModel_Download(object sender, EventArgs e)
        {
            // In demo mode nothing is downloaded, and only a message is shown.
            if (!AppContext.One.IsDemoMode)
            {
                tmpCursor = CurrentCursor;
                try
                {
                    // IsResetRequired fills this with the controllers that need a reset, and the
                    // reset dialog shows them.
                    var noMatch = new List<ControllerModel>();
                    // Stays true when no reset is needed, so the download goes ahead without a
                    // prompt; only a declined or dismissed reset dialog sets it false.
                    bool resetConfirmed = true;

                    if (Model.IsResetRequired(out noMatch))
                    {
                        using (var dialog = new ResetControllersDialog())
                        {
                            var result = dialog.ShowDialog(noMatch);
                            if (result.HasValue && result.Value)
                            {                                
                                // Confirming the reset also makes the model download cards.
                                Model.IsCardsDownload = true;
                                resetConfirmed = true;
                                
                                var resetScpNames = new List<string>();
                                // Controller names are joined with commas into one server log
                                // entry; controllers A and B log "A,B".
                                noMatch.ForEach(s => resetScpNames.Add(s.Controller));
                                var allResetScpNames = string.Join(",", resetScpNames.ToArray());
                                AppContext.One.Logger.ServerLog(string.Format("The reset was reqired for controllers:{0}.", allResetScpNames), Logging.Category.DatabaseActivity);
                            }
                            else
                                resetConfirmed = false;
                        }
                    }

                    if (resetConfirmed)
                    {
                        // Handlers are attached before RunWorkerAsync so completion is observed,
                        // and the wait cursor set here is put back in RunWorkerCompleted.
                        _backgroundWorker.DoWork += _backgroundWorker_DoWork;
                        _backgroundWorker.RunWorkerCompleted += _backgroundWorker_RunWorkerCompleted;
                        CurrentCursor = Cursors.Wait;

                        _backgroundWorker.RunWorkerAsync(5000);
                    }
                }
                catch (TimeoutException)
                {
                    MessageBox.Show("TimeoutException occured.", "WARNING", MessageBoxButton.OK, MessageBoxImage.Error);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "WARNING", MessageBoxButton.OK, MessageBoxImage.Error);
                }
            }
            else
            {
                System.Windows.MessageBox.Show("You are currently in demo mode, downloading of panels is not allowed");
            }
        }
        void _backgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                // The dialog switches to the download log before the download starts so its
                // progress appears there.
                CurrentViewModel = _downloadLogViewModel;
                Model.Download(_downloadLogViewModel);
            }
            catch (TimeoutException)
            {
                MessageBox.Show("TimeoutException occured.", "WARNING", MessageBoxButton.OK, MessageBoxImage.Error);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "WARNING", MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }
        void _backgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Controllers left offline after the download are shown together in one dialog.
            if (Model.SCPList.Any(s => s.IsOffLine))
            {
                using (var offlineDialog = new OfflineControllersDialog())
                {
                    var offlineList = Model.SCPList.Where(s => s.IsOffLine).ToList();
                    offlineDialog.ShowDialog(offlineList);
                }
            }

            // Only controllers still online receive the time zone refresh.
            var scpOnlineIds = Model.SCPList.Where(s => !s.IsOffLine).Select(s1 => s1.Scp.Id).ToList();

            if (scpOnlineIds.Count > 0)
            {
                System.Windows.Forms.Form mainForm = null;
                // The first MDI container among the open forms serves as the main form, and its
                // IAccessMethods become the command's Methods.
                foreach (System.Windows.Forms.Form f in System.Windows.Forms.Application.OpenForms)
                {
                    if (f.IsMdiContainer)
                    {
                        mainForm = f;
                        break;
                    }
                }

                Action action = () =>
                {
                    new TelmeVan.AccessUI.CustomCommand.AlarmAcknowledge.CommandTimeZoneRefresh()
                    {
                        Methods = mainForm as IAccessMethods
                    }.Execute(scpOnlineIds);
                };

                // BeginInvoke queues the refresh onto the thread that owns the main form's handle
                // and returns without waiting for it.
                mainForm.BeginInvoke(action);
            }

            // Restores the saved cursor whether or not any controller was online.
            CurrentCursor = tmpCursor;
        }
        #endregion Event Handlers

        #region Public Properties
        private Cursor mCursor = Cursors.Arrow;
        public Cursor CurrentCursor
        {
            set
            {
                // Change notification is raised only when the cursor actually changes.
                if (value != mCursor)
                {
                    mCursor = value; 
                    OnPropertyChanged("CurrentCursor");
                }
            }
            get
            {
                return mCursor;
            }
        }
        public ViewModelBase CurrentViewModel
        {
            set
            {
                // Set values
                if (value != _currentViewModel)
                {
                    // Assign the new state
                    _currentViewModel = value;
                    // Title comes from the current child, so its change is raised together with
                    // CurrentViewModel.
                    this.OnPropertyChanged("CurrentViewModel");
                    this.OnPropertyChanged("Title");
                }
            }
            get
            {
                return _currentViewModel;
            }
        }
        public string Title
        {
            get
            {
                // Title has no value of its own and is read from whichever child view model is
                // current.
                return this.CurrentViewModel.Title;
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Initiates the Child viewmodels and sets the main viewmodel's child to the controller selection viewmodel
        /// </summary>
        private void InitChildViewModels()
        {
            
            // Controller selection view
            _controllersSelectViewModel = new ControllersSelectViewModel(Model);
            // Download from the selection view starts ControllersSelectViewModel_Download, and
            // RequestClose from either child closes this dialog through OnRequestClose.
            _controllersSelectViewModel.Download += new EventHandler(ControllersSelectViewModel_Download);
            _controllersSelectViewModel.RequestClose += new EventHandler(ViewModel_RequestClose);          

            // Download/Upload log view
            _downloadLogViewModel = new DownloadLogViewModel(Model);
            _downloadLogViewModel.RequestClose += new EventHandler(ViewModel_RequestClose);            
           
            // Set the current child
            _currentViewModel = _controllersSelectViewModel;

        }
        #endregion Private Methods

    }
}
