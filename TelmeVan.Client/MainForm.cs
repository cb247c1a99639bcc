using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Web.Security;
using System.Windows.Forms;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI;
using TelmeVan.AccessUI.PropertiesDialogs;
using TelmeVan.Common.Security;

namespace TelmeVan.Client
{
    /// <summary>
    /// The client's MDI main window: the host of the access module's windows (hardware
    /// configuration, alarms, dashboard), which reach the host through IMainFormAccessMethods.
    /// </summary>
    public class MainForm : Form, IMainFormAccessMethods
    {
        private readonly ImageList _largeImageList = new ImageList { ImageSize = new System.Drawing.Size(32, 32), ColorDepth = ColorDepth.Depth32Bit };
        private readonly ImageList _smallImageList = new ImageList { ImageSize = new System.Drawing.Size(16, 16), ColorDepth = ColorDepth.Depth32Bit };
        private readonly ToolStripStatusLabel _status = new ToolStripStatusLabel();
        private IAsi _asi;
        private WebBrowser _dashBoardWebBrowser;

        public MainForm()
        {
            Text = "TelmeVan";
            IsMdiContainer = true;
            WindowState = FormWindowState.Maximized;
            var menu = new MenuStrip();
            var access = new ToolStripMenuItem("&Access");
            access.DropDownItems.Add("&Hardware Configuration", null, (sender, e) => OpenHardwareConfiguration());
            access.DropDownItems.Add("&Alarms", null, (sender, e) => OpenAlarms());
            access.DropDownItems.Add("&Monitor Hardware", null, (sender, e) => ShowChild(new MonitorHW()));
            access.DropDownItems.Add("Monitor &Transactions", null, (sender, e) => ShowChild(new MonitorTrans()));
            access.DropDownItems.Add("&Dashboard", null, (sender, e) => OpenDashboard());
            menu.Items.Add(access);
            MainMenuStrip = menu;
            var statusStrip = new StatusStrip();
            statusStrip.Items.Add(_status);
            Controls.Add(statusStrip);
            Controls.Add(menu);
        }

        public string Status
        {
            get { return _status.Text; }
            set { _status.Text = value; }
        }

        public RolePrincipal CurrentlyLoggedInUserPrincipal { get; set; }

        public IDIdentity CurrentlyLoggedInUserIdentity { get; set; }

        public ConfigHW OpenHardwareConfiguration()
        {
            return ShowChild(new ConfigHW());
        }

        public AlarmAckTrans OpenAlarms()
        {
            return ShowChild(new AlarmAckTrans());
        }

        public DashBoard OpenDashboard()
        {
            return ShowChild(new DashBoard { AccessMethods = this, DashBoardWebBrowser = _dashBoardWebBrowser ?? (_dashBoardWebBrowser = new WebBrowser()) });
        }

        /// <summary>An open window of the same type is brought forward instead of opening twice.</summary>
        private T ShowChild<T>(T child) where T : Form
        {
            var open = MdiChildren.OfType<T>().FirstOrDefault();
            if (open != null)
            {
                child.Dispose();
                open.Activate();
                return open;
            }
            child.MdiParent = this;
            child.Show();
            return child;
        }

        public ImageList LargeImageList()
        {
            return _largeImageList;
        }

        public ImageList SmallImageList()
        {
            return _smallImageList;
        }

        /// <summary>
        /// Fills both lists with the icons of the system database's Icon table, each at the index
        /// of its Icon_ID (the links' IconId is that index); an id without an image holds a blank.
        /// </summary>
        public void RefreshImageLists()
        {
            _largeImageList.Images.Clear();
            _smallImageList.Images.Clear();
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                var icons = db.Icons.ToList().ToDictionary(icon => (int)icon.Icon_ID);
                for (int id = 0; icons.Count > 0 && id <= icons.Keys.Max(); id++)
                {
                    Image image = new Bitmap(1, 1);
                    if (icons.TryGetValue(id, out var icon) && icon.DBStore == true && icon.IconImage != null)
                        image = Image.FromStream(new MemoryStream(icon.IconImage.ToArray()));
                    else if (icon != null && icon.DBStore != true && File.Exists(icon.FullPath))
                        image = Image.FromFile(icon.FullPath);
                    _largeImageList.Images.Add(image);
                    _smallImageList.Images.Add(image);
                }
            }
        }

        /// <summary>The access system interface is made once, on first use.</summary>
        public IAsi GetASI()
        {
            return _asi ?? (_asi = new AccessSystemInterface());
        }

        /// <summary>The cardholder screens are not part of this client.</summary>
        public IntPtr OpenCardholderInRunner(int screenDesignId, long cardholderId, bool enableNewButton)
        {
            return IntPtr.Zero;
        }

        /// <summary>Without the licence information of an initialised context the client runs as a demo.</summary>
        public bool IsInDemo()
        {
            return !TelmeVan.AppContext.One.IsInitialized || TelmeVan.AppContext.One.IsDemoMode;
        }

        public bool IsFormTypeOpen(Type formType, out List<Form> formInstance)
        {
            formInstance = MdiChildren.Where(formType.IsInstanceOfType).ToList();
            return formInstance.Count > 0;
        }
    }
}
