/*
 * Exposes six replay context-menu commands as ICommand properties, each backed by a RelayCommand
 * field that is built on the first read of the property and wraps one private parameterless method
 * of the same name. The view model passed to the constructor is kept in a field.
 */
using MilestonePlugin.Interfaces;
using MilestonePlugin.UI.ViewModels;
using PluginSupport.Commands;
using System.Windows.Input;

namespace MilestoneVideo.UI.Commands
{
    /// <summary>
    /// Replay context menu commands; each one is bound but its action does nothing, as in 034's
    /// replay commands, whose bodies the product's own code leaves empty.
    /// </summary>
    public class ReplayVideoContextMenuComands : IReplayVideoContextMenuCommands
    {
        /// <summary>
        /// Assigned only in the constructor; a null argument is stored as it is, with no check.
        /// </summary>
        private VideoControlViewModel _viewModel;

        #region Fields
        /// <summary>
        /// Each field stays null until its matching property is first read, and from then on holds
        /// the single command that property returns.
        /// </summary>
        private RelayCommand _copyClipBoardCommand;
        private RelayCommand _printImageCommand;
        private RelayCommand _saveImageCommand;
        private RelayCommand _exportVideoCommand;
        private RelayCommand _markStopCommand;
        private RelayCommand _markStartCommand;

        #endregion
        public ReplayVideoContextMenuComands(VideoControlViewModel viewModel)
        {
            _viewModel = viewModel;
        }

        #region Public Properties
        public ICommand CopyClipBoardCommand
        {
            // The null-coalescing assignment builds the command once; reading the property again
            // never replaces it, so a bound control keeps the same object.
            get { return _copyClipBoardCommand ?? (_copyClipBoardCommand = new RelayCommand(CopyClipBoard)); }
        }
  
        public ICommand ExportVideoCommand
        {
            get { return _exportVideoCommand ?? (_exportVideoCommand = new RelayCommand(ExportVideo)); }
        }

        public ICommand MarkStartCommand
        {
            get { return _markStartCommand ?? (_markStartCommand = new RelayCommand(MarkStart)); }
        }

        public ICommand MarkStopCommand
        {
            get { return _markStopCommand ?? (_markStopCommand = new RelayCommand(MarkStop)); }
        }

        public ICommand PrintImageCommand
        {
            get { return _printImageCommand ?? (_printImageCommand = new RelayCommand(PrintImage)); }
        }

        public ICommand SaveImageCommand
        {
            get { return _saveImageCommand ?? (_saveImageCommand = new RelayCommand(SaveImage)); }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Each private method is the execute action of its like-named command and takes no
        /// argument, which matches the non-generic RelayCommand used for all six.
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
