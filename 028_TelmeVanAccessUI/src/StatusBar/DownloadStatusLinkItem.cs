using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Utilities;
using TelmeVan.Premisys;
using WinForms = System.Windows.Forms;
using DownloadStatus = TelmeVan.Access.Common.DownloadStatus;

namespace TelmeVan.AccessUI.StatusBar
{
    /// <summary>
    ///     Defines the class to create a <see cref="DownloadStatusLinkItem" />, that is used as the type of the items added to the
    ///     Premiere status bar.
    /// </summary>
    public class DownloadStatusLinkItem : StatusLinkItem
    {
        #region Properties

        /// <summary>
        ///     Value indicating if the feature is in Demo mode.
        /// </summary>
        public bool IsInDemoMode { get; private set; }

        /// <summary>
        ///     The result of the change indicating the controllers that have been affected or which already have the configuration
        ///     yet (in sync).
        /// </summary>
        public DownloadStatus.DownloadChangeResult ChangeResult { get; private set; }

        /// <summary>
        ///     The image list to use for rendering <see cref="WinForms.TreeNode" />'s within the Select SCPs dialog.
        /// </summary>
        public ImageList Images { get; private set; }

        #endregion

        /// <summary>
        ///     Initializes a new instance of the <see cref="DownloadStatusLinkItem" /> class.
        /// </summary>
        /// <param name="changeResult">Result of the change indicating the controllers affected.</param>
        /// <param name="demoMode">Value indicating if the feature is in Demo mode.</param>
        /// <param name="imageList">The image list for icons.</param>
        /// <param name="text">The text of this status link item.</param>
        /// <param name="toolTip">The tool tip for this status link item.</param>
        /// <param name="priority">The priority of this status link item.</param>
        /// <param name="image">The image of this status link item.</param>
        public DownloadStatusLinkItem(DownloadStatus.DownloadChangeResult changeResult, bool demoMode, ImageList imageList,
                                      string text, string toolTip, byte priority, System.Drawing.Image image)
            : base(text, toolTip, priority, image)
        {
            ChangeResult = changeResult;
            IsInDemoMode = demoMode;
            Images = imageList;
        }

        /// <summary>        
        /// Initializes a new instance of the <see cref="DownloadStatusLinkItem"/> class.        
        /// </summary>        
        /// <param name="changeResult">Result of the change indicating the controllers affected.</param>
        /// <param name="demoMode">Value indicating if the feature is in Demo mode.</param>
        /// <param name="imageList">The image list to use for rendering <see cref="WinForms.TreeNode" />s within the Select SCPs dialog.</param>
        /// <param name="text">The text of this status link item.</param>        
        /// <param name="toolTip">The tool tip for this status link item.</param>         
        /// <param name="priority">The priority of this status link item.</param>        
        public DownloadStatusLinkItem(DownloadStatus.DownloadChangeResult changeResult, bool demoMode, ImageList imageList,
                            string text, string toolTip, byte priority)
            : this(changeResult, demoMode, imageList, text, toolTip, priority, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DownloadStatusLinkItem"/> class with the default priority of a status item.
        /// </summary>
        public DownloadStatusLinkItem(DownloadStatus.DownloadChangeResult changeResult, bool demoMode, ImageList imageList,
                            string text, string toolTip)
            : this(changeResult, demoMode, imageList, text, toolTip, DefaultPriority, null)
        {
        }

        /// <summary>
        ///     Display a window allowing the user to view controllers that are both in sync with a particular feature                     
        ///     and controllers that aren't in sync. From this window you can send downloads to 
        ///     individual controllers that aren't in sync.
        /// </summary>
        public override void ExecuteAction()
        {
            // Builds one SCP per affected controller ID from the change result for the selection
            // window.
            List<SCP> scps =
                ChangeResult.ControllersAffected.Select(controllerId => new SCP(controllerId)).ToList();

            // Disposed after the modal window closes, so nothing is kept once the user finishes.
            using (var win = new Wpf.SCPSelectDialog.ScpSelectWindow(scps, IsInDemoMode))
            {
                win.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                win.BringIntoView();
                win.ShowDialog();
            }
        }
    }
}
