// Stand-in for the ProWatch ActivePortal API (DravoVia.ProWatchAP.PWPortal). The real lookups read
// the ProWatch server's database, which is not here: this plain stand-in finds no user and no
// workstation, so callers take their "not found" path.
using DravoVia.ProWatch.BadManDB;

namespace DravoVia.ProWatchAP.PWPortal
{
    public static class PWUser
    {
        public static bool GetUserId(DBConnection connection, string userName, ref byte[] userId)
        {
            return false;
        }
    }

    public static class Wrkst
    {
        public static bool GetWrkstId(DBConnection connection, string workstationName, ref byte[] workstationId)
        {
            return false;
        }
    }
}
