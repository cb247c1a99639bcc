using System.Windows.Forms;

namespace XPressEntryWeb
{
    // The launcher's start: it shows the splash, which opens the web address and ends the program.
    static class Program
    {
        [System.STAThread]
        static void Main() => Application.Run(new frmXPEWeb());
    }
}
