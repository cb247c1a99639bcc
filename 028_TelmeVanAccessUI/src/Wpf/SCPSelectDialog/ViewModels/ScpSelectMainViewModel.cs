/*
 * Coordinates the controller selection dialog by building one shared model, from a link node, an
 * SCP list or SCP ids, and two child view models over it, starting on the selection view. When the
 * selection view raises Download, it may first ask the user to confirm a controller reset. It then
 * runs the download on a background worker under a wait cursor, switching the visible view to the
 * download log. On completion it lists offline controllers, queues a time zone refresh for online
 * ones on the main MDI form, and restores the cursor. Close requests from both child views are
 * forwarded as this view model's own.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Input;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.CustomCommand.TimeZone;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Views;
using TelmeVan.Premisys;
using Cursor = System.Windows.Input.Cursor;
using Cursors = System.Windows.Input.Cursors;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels
{
    public class ScpSelectMainViewModel : ViewModelBase
    {
        private ControllersSelectViewModel _controllersSelectViewModel;
        private DownloadLogViewModel _downloadLogViewModel;
        private ViewModelBase _currentViewModel;
        private readonly BackgroundWorker _backgroundWorker = new BackgroundWorker();
        private Cursor _cursor = Cursors.Arrow;
        /// <summary>
        /// Keeps the cursor that was showing before the wait cursor was set, so the completion
        /// handler can put it back.
        /// </summary>
        private Cursor _tmpCursor;

        /// <summary>
        /// The base receives no model. Each constructor sets Model and only then creates the child
        /// view models, which are handed that model, so this order must be kept.
        /// </summary>
        public ScpSelectMainViewModel(LinkNode node, bool isDemo)
            : base(null)
        {
            Model = new ScpSelectMainModel(node, isDemo);
            InitChildViewModels();
        }

        public ScpSelectMainViewModel(IEnumerable<SCP> controllers, bool isDemo)
            : base(null)
        {
            Model = new ScpSelectMainModel(controllers, isDemo);
            InitChildViewModels();
        }

        public ScpSelectMainViewModel(IEnumerable<int> scpIds, bool isDemo)
            : base(null)
        {
            Model = new ScpSelectMainModel(scpIds, isDemo);
            InitChildViewModels();
        }

        private void ViewModelRequestClose(object sender, EventArgs e)
        {
            OnRequestClose();
        }

        public Cursor CurrentCursor
        {
            get { return _cursor; }
            set
            {
                if (value != _cursor)
                {
                    _cursor = value;
                    OnPropertyChanged("CurrentCursor");
                }
            }
        }

        /// <summary>
        /// Handles the selection view's Download event. In demo mode it only shows a message. If
        /// the model reports controllers needing a reset, the user must confirm: confirming sets
        /// IsCardsDownload and logs the names, declining cancels the download. Exceptions raised
        /// before the worker starts are shown as warnings.
        /// </summary>
        private void ControllersSelectViewModelDownload(object sender, EventArgs e)
        {
            if (!AppContext.One.IsDemoMode)
            {
                _tmpCursor = CurrentCursor;
                try
                {
                    List<ControllerModel> resetControllerModels;
                    var isResetSuccessed = true;
                    if (Model.IsResetRequired(out resetControllerModels))
                    {
                        using (var dialog = new ResetControllersDialog())
                        {
                            var resetScpNames = new List<string>();
                            // Names are collected for the log line; controllers named A and B are
                            // logged as "A,B".
                            resetControllerModels.ForEach(s => resetScpNames.Add(s.Controller));

                            var dialogResult = dialog.ShowDialog(resetControllerModels);
                            // ShowDialog returns a nullable bool; only an explicit true counts as
                            // confirmation, while null or false cancel the download.
                            if (dialogResult.HasValue && dialogResult.Value)
                            {
                                Model.IsCardsDownload = true;
                                var scpAsString = string.Join(",", resetScpNames.ToArray());
                                AppContext.One.Logger.ServerLog($"The reset was required for controllers:{scpAsString}.", Logging.Category.ManagementAction);
                            }
                            else
                            {
                                isResetSuccessed = false;
                            }
                        }
                    }

                    if (isResetSuccessed)
                    {
                        _backgroundWorker.DoWork += BackgroundWorkerDoWork;
                        _backgroundWorker.RunWorkerCompleted += BackgroundWorkerRunWorkerCompleted;
                        CurrentCursor = Cursors.Wait;
                        _backgroundWorker.RunWorkerAsync(5000);
                    }
                }
                catch (TimeoutException)
                {
                    System.Windows.MessageBox.Show(ResUI.TimeoutException_occurred_, ResUI.WARNINGCaps, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
                }
                catch (Exception ex)
                {
                    System.Windows.MessageBox.Show(ex.Message, ResUI.WARNINGCaps, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
                }
            }
            else
            {
                System.Windows.MessageBox.Show(ResUI.You_are_currently_in_demo_mode__downloading_of_panels_is_not_allowed);
            }
        }

        /// <summary>
        /// Runs on the worker thread: it shows the download log view, then has the model download
        /// while writing progress into that log view model. Exceptions are caught and shown here,
        /// so the completion handler still runs with no error reported.
        /// </summary>
        private void BackgroundWorkerDoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                CurrentViewModel = _downloadLogViewModel;
                Model.Download(_downloadLogViewModel);
            }
            catch (TimeoutException)
            {
                System.Windows.MessageBox.Show(ResUI.TimeoutException_occurred_, ResUI.WARNINGCaps, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, ResUI.WARNINGCaps, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
            }
        }

        /// <summary>
        /// Raised by the worker after DoWork returns, including when the download failed and DoWork
        /// caught the exception.
        /// </summary>
        private void BackgroundWorkerRunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Holds every controller ticked for download. Offline ones are shown in a dialog, and
            // the rest are refreshed.
            var onlineControllers = Model.ScpList.Where(c=> c.Download).ToList();
            if (onlineControllers.Any(s => s.IsOffLine))
            {
                using (OfflineControllersDialog rlDialog = new OfflineControllersDialog())
                {
                    var controllerModels = onlineControllers.Where(s => s.IsOffLine).ToList();
                    rlDialog.ShowDialog(controllerModels);
                }
            }

            // With three ticked controllers of which one is offline, the dialog lists that one,
            // and the ids of the other two are refreshed.
            var scpOnlineIds = onlineControllers.Where(s => !s.IsOffLine).Select(s1 => s1.Scp.Id).ToList();
            if (scpOnlineIds.Count > 0)
            {
                // The refresh is run by the first open WinForms form that is an MDI container; if
                // no such form is open, nothing is refreshed. BeginInvoke queues the work on that
                // form's thread without waiting for it.
                var mainForm = Application.OpenForms.Cast<Form>().FirstOrDefault(form => form.IsMdiContainer);
                if (mainForm != null)
                {
                    mainForm.BeginInvoke((Action) (() =>
                    {
                        // The as cast leaves Methods null if the main form does not implement
                        // IMainFormAccessMethods.
                        var refreshCommand = new CommandTimeZoneRefresh
                                                 {
                                                     Methods = mainForm as IMainFormAccessMethods
                                                 };
                        // Executes the refresh command once for each online controller id.
                        scpOnlineIds.ForEach(c=> refreshCommand.Execute(c));
                    }));
                }
            }
            // Reached whether or not a dialog was shown or a refresh was queued, so the saved
            // cursor is restored in each of these cases.
            CurrentCursor = _tmpCursor;
        }

        public ViewModelBase CurrentViewModel
        {
            get
            {
                return _currentViewModel;
            }
            set
            {
                if (value != _currentViewModel)
                {
                    _currentViewModel = value;
                    OnPropertyChanged("CurrentViewModel");
                    // Title is read from the current child, so it must be re-announced whenever
                    // the child changes.
                    OnPropertyChanged("Title");
                }
            }
        }

        public string Title
        {
            // Every constructor sets the current view model through InitChildViewModels, so it is
            // not null here.
            get { return CurrentViewModel.Title; }
        }

        private void InitChildViewModels()
        {
            _controllersSelectViewModel = new ControllersSelectViewModel(Model);
            _controllersSelectViewModel.Download += ControllersSelectViewModelDownload;
            _controllersSelectViewModel.RequestClose += ViewModelRequestClose;

            _downloadLogViewModel = new DownloadLogViewModel(Model);
            _downloadLogViewModel.RequestClose += ViewModelRequestClose;

            // Assigns the field directly, so no change notification fires during construction, and
            // the selection view is shown first.
            _currentViewModel = _controllersSelectViewModel;
        }
    }
}
