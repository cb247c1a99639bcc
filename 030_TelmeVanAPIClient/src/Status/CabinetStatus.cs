/*
 * Wraps a cabinet's status as name/value string pairs and keeps the caller's list instance, so
 * later changes to that list show through.
 */
namespace TelmeVan.APIClient.Status;

using System.Collections.Generic;

public class CabinetStatus : StatusBase
{
    public List<KeyValuePair<string, string>> StatusList
    {
        get;
        private set;
    }

    internal CabinetStatus(short id, short namespaceid, List<KeyValuePair<string, string>> statusList) : base(id, namespaceid)
    {
        this.StatusList = statusList;
    }
}
