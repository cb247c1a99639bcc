/*
 * Shows a borderless splash form centered on screen for 2.5 seconds, then tries to open a web
 * address and exits the application.
 */
using System;
using System.Diagnostics;
using System.Threading.Tasks;
using System.Windows.Forms;
namespace XPressEntryWeb
{
    public partial class frmXPEWeb
    {
        public frmXPEWeb()
        {
            Load += frmXPEWeb_Load;
            InitializeComponent();
        }

        private async void frmXPEWeb_Load(object sender, EventArgs e)
        {
            CenterToScreen();
            // Awaiting instead of blocking lets the form paint during the pause.
            await Task.Delay(2500);
            try
            {
                Process.Start("http://entryserver.example");
            }
            catch (Exception ex)
            {
            }
            // Reached even when the launch fails, because the catch is empty.
            Application.Exit();
        }
    }
}
