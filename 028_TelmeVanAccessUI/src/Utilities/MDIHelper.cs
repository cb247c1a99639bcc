using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Windows.Forms.Integration;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Shows a WPF window as a child window of a Windows Forms MDI container: its content is
    /// hosted in an MDI child form with the window's title and size.
    /// </summary>
    public static class MDIHelper
    {
        private static readonly ConditionalWeakTable<System.Windows.Window, Form> _children =
            new ConditionalWeakTable<System.Windows.Window, Form>();

        /// <summary>
        /// Hosts the window in an MDI child of <paramref name="mdiContainer"/>, or brings the
        /// child forward when the window is already hosted.
        /// </summary>
        public static void MakeMDI(Form mdiContainer, System.Windows.Window window)
        {
            if (_children.TryGetValue(window, out Form existing) && !existing.IsDisposed)
            {
                existing.Activate();
                return;
            }

            // The content leaves the window before the host takes it: an element has one parent.
            var content = (System.Windows.UIElement)window.Content;
            window.Content = null;
            var host = new ElementHost { Dock = DockStyle.Fill, Child = content };
            var child = new Form
            {
                MdiParent = mdiContainer,
                Text = window.Title,
                Width = double.IsNaN(window.Width) ? 525 : (int)window.Width,
                Height = double.IsNaN(window.Height) ? 400 : (int)window.Height
            };
            child.Controls.Add(host);
            child.FormClosed += (sender, e) =>
            {
                host.Child = null;
                window.Close();
            };
            _children.Remove(window);
            _children.Add(window, child);
            child.Show();
        }
    }
}
