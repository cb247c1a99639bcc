/*
 * Hosts an embedded web browser showing a dashboard page whose address comes from the configured
 * service URL. A JavascriptInterfaceObject is attached to the page's scripts, carrying the user's
 * password hash. The window's location, size and state are restored from and saved to the user's
 * State under "DashBoardWindowState".
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.PropertiesDialogs;
using TelmeVan.BusinessObject;
using TelmeVan.Common.Security;
using TelmeVan.Common;
using TelmeVan.Premisys;


namespace TelmeVan.AccessUI.PropertiesDialogs
{

    public class DashBoard : Common.Base.IDWinform
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.WebBrowser _DashBoardBrowser;

        /// <summary>
        /// AccessMethods and ImageList are handed to the script object, and DashBoardWebBrowser
        /// must be set before the form loads.
        /// </summary>
        public TelmeVan.Access.Common.IMainFormAccessMethods AccessMethods { get; set; }
        public ImageList ImageList { get; set; }
        public System.Windows.Forms.WebBrowser DashBoardWebBrowser { get; set; }
        public DashBoard()
        {
            InitializeComponent();

        }

        /// <summary>
        /// Writes two lowercase hex digits per byte, so {0x0A, 0xFF} gives "0aff".
        /// </summary>
        private static string ByteArrayToString(byte[] ba)
        {
            var hex = new StringBuilder(ba.Length * 2);
            foreach (byte b in ba)
                hex.AppendFormat("{0:x2}", b);
            return hex.ToString();
        }

        /// <summary>
        /// Returns null when no user matches the configured username. A stored password starting
        /// with ':' returns the configured API password instead. Any other stored password is
        /// decoded from Base64 and returned as hex.
        /// </summary>
        private static string GetCurrentUserPasswordHash()
        {
            var currentSysUser = SysUser.Read(AppContext.One.Settings.Username);
            if (currentSysUser == null)
            {
                return null;
            }
            if (currentSysUser.Password[0] == ':')
            {
                return AppContext.One.Settings.ApiPassword;
            }
            var password = Convert.FromBase64String(currentSysUser.Password);
            return ByteArrayToString(password);
        }

        private void DashBoard_Load(object sender, EventArgs e)
        {
            // The browser comes from the DashBoardWebBrowser property, so loading the form without
            // setting it throws.
            _DashBoardBrowser = DashBoardWebBrowser;

            _DashBoardBrowser.Dock = DockStyle.Fill;
            _DashBoardBrowser.Location = new Point(0, 0);
            _DashBoardBrowser.MinimumSize = new Size(20, 20);
            _DashBoardBrowser.Name = @"_DashBoardBrowser";
            _DashBoardBrowser.Size = new Size(768, 574);
            _DashBoardBrowser.TabIndex = 0;

            Controls.Add(_DashBoardBrowser);
            // Everything after the last '/' is replaced with "dashboard", so a/b/Service becomes
            // a/b/dashboard/www/. If the URL has no '/' past position 0, "/www/" is appended
            // unchanged.
            var url = AppContext.One.Settings.PremiSysWcfServiceURL;
            var index = url.LastIndexOf('/');
            if (index > 0)
            {
                url = url.Substring(0, index + 1) + @"dashboard";
            }

            _DashBoardBrowser.Url = new Uri(url + "/www/");

            var dashboard = new JavascriptInterfaceObject(this.AccessMethods, this.ImageList);
            _DashBoardBrowser.ObjectForScripting = dashboard;

            // The hash is set on the same object the page's scripts already reference, so scripts
            // see it through GetCurrentPasswordHash.
            dashboard._passwordHashForUser = GetCurrentUserPasswordHash();

            _DashBoardBrowser.ScriptErrorsSuppressed = true;

            // Without saved state the form keeps its defaults, and the move and resize handlers
            // below are not attached.
            if (!State.Contains("DashBoardWindowState"))
                return;

            var fi = (IDFormInfo)State["DashBoardWindowState"];

            Location = fi.Location;
            Size = fi.Size;
            if (!IsOnScreen(this))
                Location = new Point(0, 0);
            // A saved minimized state is restored as Normal.
            WindowState = fi.WindowState == FormWindowState.Minimized ? FormWindowState.Normal : fi.WindowState;
            FormInfo.FormMiscState = fi.FormMiscState;

            ResizeEnd += DashBoard_ResizeEnd;
            LocationChanged += DashBoard_LocationChanged;
        }

        /// <summary>
        /// True if the form's rectangle intersects the working area of any screen.
        /// </summary>
        private static bool IsOnScreen(Control form)
        {
            Screen[] screens = Screen.AllScreens;
            return screens
                .Select(screen => new { screen, formRectangle = new Rectangle(form.Left, form.Top, form.Width, form.Height) })
                .Where(@t => @t.screen.WorkingArea.IntersectsWith(@t.formRectangle))
                .Any(@t => true);
        }

        private void DashBoard_FormClosed(object sender, FormClosedEventArgs e)
        {
            SaveFormInfoToUsersState();
            Controls.Remove(_DashBoardBrowser);
            // Navigating to about:blank unloads the dashboard page after the browser is removed.
            _DashBoardBrowser.Url = new Uri("about:blank", UriKind.Absolute);
        }

        private void SaveFormInfoToUsersState()
        {
            // While minimized, RestoreBounds supplies the normal-window bounds so those are what
            // gets saved.
            var fi = new IDFormInfo
            {
                Location = ((WindowState == FormWindowState.Minimized) ? RestoreBounds.Location : Location),
                Size = ((WindowState == FormWindowState.Minimized) ? RestoreBounds.Size : Size),
                WindowState = WindowState,
                FormMiscState = FormInfo.FormMiscState
            };
            State["DashBoardWindowState"] = fi;
        }

        private void DashBoard_LocationChanged(object sender, EventArgs e)
        {

            SaveFormInfoToUsersState();
        }

        private void DashBoard_ResizeEnd(object sender, EventArgs e)
        {
            SaveFormInfoToUsersState();
        }

        #region Windows Form Designer generated code

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if ((disposing) && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            // 
            // DashBoard
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(768, 574);
            MinimumSize = new Size(784, 613);
            Name = "DashBoard";
            Text = "Dashboard";
            FormClosed += DashBoard_FormClosed;
            Load += DashBoard_Load;
            ResumeLayout(false);
        }


        #endregion
    }
}
