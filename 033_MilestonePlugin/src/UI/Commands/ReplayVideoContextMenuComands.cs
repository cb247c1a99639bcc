using MilestonePlugin.Interfaces;
using MilestonePlugin.UI.ViewModels;
using System.Windows.Input;
using PluginSupport.Commands;

namespace MilestoneVideo.UI.Commands
{
    /// <summary>
    /// Exposes the replay view's context-menu actions as ICommand properties that WPF can bind to.
    /// </summary>
    public class ReplayVideoContextMenuComands : IReplayVideoContextMenuCommands
    {
        #region Data members

        /// <summary>
        /// Held for the command actions, but none of the method bodies read it yet.
        /// </summary>
        private VideoControlViewModel _viewModel;
        private RelayCommand _copyClipBoardCommand;
        private RelayCommand _printImageCommand;
        private RelayCommand _saveImageCommand;
        private RelayCommand _exportVideoCommand;
        private RelayCommand _markStopCommand;
        private RelayCommand _markStartCommand;

        #endregion

        #region Properties

        /// <summary>
        /// Copy the clipboard
        /// </summary>
        public ICommand CopyClipBoardCommand
        {
            get
            {
                // Lazy creation means each property hands out the same RelayCommand instance on
                // every get, so bindings keep one stable command. The check isn't locked, so it
                // assumes the getter runs on the UI thread.
                if (_copyClipBoardCommand == null)
                {
                    // The lambda wraps an instance method, so each command keeps this object alive
                    // for as long as a binding holds it.
                    _copyClipBoardCommand = new RelayCommand(() =>
                    {
                        CopyClipBoard();
                    });
                }
                return _copyClipBoardCommand;
            }
        }

        /// <summary>
        /// Export the video
        /// </summary>
        public ICommand ExportVideoCommand
        {
            get
            {
                if (_exportVideoCommand == null)
                {
                    _exportVideoCommand = new RelayCommand(() =>
                    {
                        ExportVideo();
                    });
                }
                return _exportVideoCommand;
            }
        }

        /// <summary>
        /// Mark the start
        /// </summary>
        public ICommand MarkStartCommand
        {
            get
            {
                if (_markStartCommand == null)
                {
                    _markStartCommand = new RelayCommand(() =>
                    {
                        MarkStart();
                    });
                }
                return _markStartCommand;
            }
        }

        /// <summary>
        /// Mark the stop
        /// </summary>
        public ICommand MarkStopCommand
        {
            get
            {
                if (_markStopCommand == null)
                {
                    _markStopCommand = new RelayCommand(() =>
                    {
                        MarkStop();
                    });
                }
                return _markStopCommand;
            }
        }




        /// <summary>
        /// Print the current image
        /// </summary>
        public ICommand PrintImageCommand
        {
            get
            {
                if (_printImageCommand == null)
                {
                    _printImageCommand = new RelayCommand(() =>
                    {
                        PrintImage();
                    });
                }
                return _printImageCommand;
            }
        }

        /// <summary>
        /// Save the current image
        /// </summary>
        public ICommand SaveImageCommand
        {
            get
            {
                if (_saveImageCommand == null)
                {
                    _saveImageCommand = new RelayCommand(() =>
                    {
                        SaveImage();
                    });
                }
                return _saveImageCommand;
            }
        }


        #endregion


        #region Ctor
        /// <summary>
        /// The view model is stored without a null check, so any later action that uses it needs a
        /// non-null argument.
        /// </summary>
        public ReplayVideoContextMenuComands(VideoControlViewModel viewModel)
        {
            _viewModel = viewModel;
        }
        #endregion

        #region Methods
        /// <summary>
        /// The action bodies are empty, so invoking any of these commands currently has no effect.
        /// </summary>
        private void CopyClipBoard()
        {

        }

        private void PrintImage()
        { 
        
        }

        private void SaveImage()
        {

        }
        private void ExportVideo()
        { 
        
        }
        private void MarkStop()
        {

        }
        private void MarkStart()
        { 
        
        }
        #endregion
    }
}
