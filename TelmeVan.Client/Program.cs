using System;
using System.Windows.Forms;
using TelmeVan.AccessUI;
using TelmeVan.Settings;

namespace TelmeVan.Client
{
    internal static class Program
    {
        /// <summary>
        /// Sets up the application context from the settings store, signs the user in and opens
        /// the main window. When the settings store (the system database) cannot be reached the
        /// window still opens, without a signed-in user, and says why in its status line.
        /// </summary>
        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            var mainForm = new MainForm();
            // A window that fails on the UI thread is handled as the start's own failure: the
            // main window stays and says what failed.
            Application.ThreadException += (sender, e) =>
            {
                AppContext.One.ExHandler.Handle(e.Exception);
                mainForm.Status = e.Exception.Message;
            };
            try
            {
                AppContext.One.Initialize();
                using (var signIn = new AuthenticateUser())
                {
                    if (signIn.ShowDialog() != DialogResult.OK)
                        return;
                    mainForm.CurrentlyLoggedInUserIdentity = signIn.UserIDentity;
                    mainForm.CurrentlyLoggedInUserPrincipal = signIn.UserPrincipal;
                }
                mainForm.RefreshImageLists();
            }
            catch (AppSettingsInitializationException ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                mainForm.Status = ex.Message;
            }
            Application.Run(mainForm);
        }
    }
}
