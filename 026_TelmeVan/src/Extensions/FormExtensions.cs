/*
 * Shows a dialog at a chosen start position and switches a form's visible text to another culture
 * at run time. SetLanguage sets the thread's UI culture, loads resources for the form's type, then
 * re-texts menu items, every nested control and finally the form title.
 */
using System.ComponentModel;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;

namespace TelmeVan.Extensions
{
    public static class FormExtensions
    {
        public static System.Windows.Forms.DialogResult ShowDialog(this Form f, Form mdiParent, FormStartPosition startupPosition)
        {
            // StartPosition is read when the form is shown, so it must be set before ShowDialog.
            f.StartPosition = startupPosition;

            return f.ShowDialog(mdiParent);
        }

        public static void SetLanguage(this Form form, CultureInfo lang)
        {
            Thread.CurrentThread.CurrentUICulture = lang;

            ComponentResourceManager resources = new ComponentResourceManager(form.GetType());

            if (form.MainMenuStrip != null)
            {
                ApplyResourceToControl(resources, form.MainMenuStrip, lang);
            }

            ApplyResourceToControl(resources, form, lang);
            // The form's own caption is stored under the key "$this.Text", not under its Name.
            form.Text = resources.GetString("$this.Text", lang);
        }

        private static void ApplyResourceToControl(ComponentResourceManager resources, Control control, CultureInfo lang)
        {
            // Depth-first: each child's subtree is handled before that child's own text is set; a
            // missing Name plus ".Text" key leaves the text unchanged.
            foreach (Control c in control.Controls)
            {
                ApplyResourceToControl(resources, c, lang);
                string text = resources.GetString(c.Name + ".Text", lang);
                if (text != null)
                {
                    c.Text = text;
                }
            }
        }

        private static void ApplyResourceToControl(ComponentResourceManager resources, MenuStrip menu, CultureInfo lang)
        {
            // Only top-level menu items are re-texted; items inside drop-downs are not visited.
            foreach (ToolStripItem c in menu.Items)
            {
                string text = resources.GetString(c.Name + ".Text", lang);
                if (text != null)
                {
                    c.Text = text;
                }
            }
        }
    }
}
