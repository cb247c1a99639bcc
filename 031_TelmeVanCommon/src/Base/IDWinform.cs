using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace TelmeVan.Common.Base
{
    /// <summary>
    /// The client's window base: a form that keeps its layout (<see cref="FormInfo"/>) and the
    /// signed-in user's window state (<see cref="State"/>), which each window reads on load and
    /// writes as it is moved, resized or closed.
    /// </summary>
    public class IDWinform : Form
    {
        private static readonly Hashtable _state = Hashtable.Synchronized(new Hashtable());
        private readonly IDFormInfo _formInfo = new IDFormInfo();

        /// <summary>
        /// The user's window state of this session, one entry per key, shared by all windows.
        /// </summary>
        protected IDictionary State
        {
            get { return _state; }
        }

        /// <summary>
        /// The layout this window shows once <see cref="SetFormInfo"/> is called.
        /// </summary>
        protected IDFormInfo FormInfo
        {
            get { return _formInfo; }
        }

        /// <summary>
        /// Puts the window at the location, size and state of <see cref="FormInfo"/>; a minimised
        /// window opens in the normal state.
        /// </summary>
        protected void SetFormInfo()
        {
            StartPosition = FormStartPosition.Manual;
            if (FormInfo.Size != Size.Empty)
            {
                Size = FormInfo.Size;
            }
            Location = FormInfo.Location;
            WindowState = FormInfo.WindowState == FormWindowState.Minimized ? FormWindowState.Normal : FormInfo.WindowState;
        }
    }
}
