using System;
using System.Drawing;
using System.Windows.Forms;

namespace TelmeVan.Common
{
    /// <summary>
    /// A window's saved layout: where it stood, its size and state, and what else the window
    /// keeps of itself (<see cref="FormMiscState"/>).
    /// </summary>
    [Serializable]
    public class IDFormInfo
    {
        public Point Location { get; set; }

        public Size Size { get; set; }

        public FormWindowState WindowState { get; set; }

        public object FormMiscState { get; set; }
    }
}
