/*
 * Wraps an indicator icon's status as name/value string pairs and keeps the caller's list
 * instance, so later changes to that list show through.
 */
namespace TelmeVan.APIClient.Status;

using System.Collections.Generic;

public class IndicatorIconStatus : StatusBase
{
    public List<KeyValuePair<string, string>> StatusList
    {
        get;
        private set;
    }

    internal IndicatorIconStatus(short id, short namespaceid, List<KeyValuePair<string, string>> statusList)
        : base(id, namespaceid)
    {
        this.StatusList = statusList;
    }
}
