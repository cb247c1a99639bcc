// Stand-in for the Windows Installer COM type library (interop namespace WindowsInstaller) that the
// XPressEntry server uses to read a property, e.g. ProductVersion, of an .msi package. Only the
// members that the server calls are declared. Windows Installer and its COM server exist on Windows
// only; here the server finds no "WindowsInstaller.Installer" ProgID, so its lookup fails and it
// reports an empty version, as it does for any unreadable package.
namespace WindowsInstaller
{
    public interface Installer
    {
        Database OpenDatabase(string datapath, object openMode);
    }

    public interface Database
    {
        View OpenView(string sql);
    }

    public interface View
    {
        void Execute(Record parameters);
        Record Fetch();
    }

    public interface Record
    {
        string StringData(int field);
    }
}
