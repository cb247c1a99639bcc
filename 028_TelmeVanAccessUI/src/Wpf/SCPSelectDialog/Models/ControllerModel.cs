/*
 * Holds one controller's row in the selection dialog: the SCP object, display names for its
 * controller, site and channel, a Download flag that raises change notification when toggled, and
 * an IsOffLine flag that is set without notification.
 */
using TelmeVan.Common.Wpf;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models
{
    using SCP = TelmeVan.Premisys.SCP;

    public class ControllerModel : NotifyPropertyChangedBase
    {
        private bool _download;

        public ControllerModel(SCP scp, string scpName, string siteName, string channelName)
        {
            Scp = scp;
            Controller = scpName;
            Site = siteName;
            Channel = channelName;
        }

        public bool Download
        {
            get { return _download; }
            set
            {
                // Notifies only on a real change, so assigning the same value again raises no
                // PropertyChanged event.
                if (_download != value)
                {
                    _download = value;
                    OnPropertyChanged("Download");
                }
            }
        }

        public SCP Scp { get; set; }
        public string Site { get; set; }
        public string Channel { get; set; }
        public string Controller { get; set; }
        public bool IsOffLine { get; set; }
    }
}
