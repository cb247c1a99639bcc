using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog
{
    /// <summary>
    /// The controller download window: the controllers to download (those of the node or ids it
    /// is opened for are marked), then the download's progress and log.
    /// </summary>
    public partial class ScpSelectWindow : Window, IDisposable
    {
        private readonly ScpSelectMainViewModel _viewModel;

        public ScpSelectWindow(LinkNode node, bool isDemo)
            : this(new ScpSelectMainViewModel(node, isDemo))
        {
        }

        public ScpSelectWindow(IEnumerable<int> scpIds, bool isDemo)
            : this(new ScpSelectMainViewModel(scpIds, isDemo))
        {
        }

        public ScpSelectWindow(IEnumerable<SCP> controllers, bool isDemo)
            : this(new ScpSelectMainViewModel(controllers, isDemo))
        {
        }

        private ScpSelectWindow(ScpSelectMainViewModel viewModel)
        {
            InitializeComponent();
            _viewModel = viewModel;
            _viewModel.RequestClose += ViewModelRequestClose;
            DataContext = _viewModel;
        }

        /// <summary>
        /// Outside demo mode always. In demo mode only one or two controllers of a single rack
        /// may be downloaded; the window then offers just those.
        /// </summary>
        public bool CanShowDownloadDialog()
        {
            ScpSelectMainModel model = _viewModel.Model;
            if (!model.IsDemo)
            {
                return true;
            }
            List<ControllerModel> allowed = model.FilterDownloadDialogForRackArmorDemo();
            if (allowed.Count == 0 || allowed.Any(controller => controller == null))
            {
                MessageBox.Show(ResUI.You_are_currently_in_demo_mode__downloading_of_panels_is_not_allowed);
                return false;
            }
            model.ScpList = allowed;
            return true;
        }

        public void Dispose()
        {
            _viewModel.RequestClose -= ViewModelRequestClose;
        }

        private void ViewModelRequestClose(object sender, EventArgs e)
        {
            Close();
        }
    }
}
