/*
 * Holds sets of site, channel, panel, gateway and source IDs that decide which access events a
 * subscriber receives, and tests event fields against them. The Add methods create each set on
 * first use and skip duplicates, the Clear methods reset sets to null, and a null or empty set
 * means that category does not filter at all. Matches maps the event's namespace ID to one of two
 * site namespaces, which decides which checks apply and whether a gateway ID is derived from the
 * source. AddTo and Clone_add copy these sets into another spec, and the reply-type and
 * hardware-status members forward through casts.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Services;
using TelmeVan.Text;

namespace TelmeVan.Access.Eventing
{
  using IAccessHardwareStatusFilterSpec = TelmeVan.Access.Common.Services.IAccessHardwareStatusFilterSpec;
  using IAccessHardwareStatusFilterFields = TelmeVan.Access.Common.Services.IAccessHardwareStatusFilterFields;
  using AccessHardwareStatusFilterSpec = HardwareStatusing.AccessHardwareStatusFilterSpec;
  
  #region AccessSubscriptionFilterSpecBase

  [Serializable]
  public class AccessSubscriptionFilterSpecBase : IAccessSubscriptionFilterSpec, IAccessHardwareStatusFilterSpec
  {
    /// <summary>
    /// Site IDs grouped by the namespace key they were added under; Matches looks them up only
    /// under key 1 or 167, as returned by NamespaceIdToSiteNamespaceId. Each list built by AddItem
    /// holds at least one ID.
    /// </summary>
    private Dictionary<Int16, List<Int16>> _siteIDs;
    /// <summary>
    /// Each ID list stays null until its first Add and returns to null on Clear; null and empty
    /// both mean no filtering for that category.
    /// </summary>
    private List<Int16> _channelIDs;

    private List<Int16> _panelIDs;
    private List<Int16> _gatewayIDs;
    private List<Int16> _sourceIDs;
    
    // convert linked edge IDs to gatewayIDs
    private static readonly LinkedEdgeDeviceIdToGatewayId EdgeDeviceIdToGatewayId = new LinkedEdgeDeviceIdToGatewayId();
    
    #region Public Properties

    /// <summary>
    /// Built through the virtual Description_add, so a subclass can extend the text by overriding
    /// it.
    /// </summary>
    public String Description
    {
      get
      {
        StringBuilder sb = new StringBuilder();

        Description_add(sb);

        return sb.ToString();
      }
    }

    public bool HasSiteIDs
    {
      get { return !GetIsEmpty(_siteIDs); }
    }

    public bool HasChannelIDs
    {
      get { return !GetIsEmpty(_channelIDs); }
    }

    /// <summary>
    /// Returns a new array on each call, so callers cannot change the stored list through it; null
    /// when no channel ID was added or the set was cleared.
    /// </summary>
    public Int16[] ChannelIDs
    {
      get
      {
        if (_channelIDs == null)
          return null;

        return _channelIDs.ToArray();
      }
    }

    public bool HasPanelIDs
    {
      get { return !GetIsEmpty(_panelIDs); }
    }

    public bool HasGatewayIDs
    {
      get { return !GetIsEmpty(_gatewayIDs); }
    }

    public Int16[] PanelIDs
    {
      get
      {
        if (_panelIDs == null)
          return null;

        return _panelIDs.ToArray();
      }
    }

    public Int16[] GatewayIDs
    {
      get
      {
        if (_gatewayIDs == null)
          return null;

        return _gatewayIDs.ToArray();
      }
    }

    public bool HasSourceIDs
    {
      get { return !GetIsEmpty(_sourceIDs); }
    }

    public Int16[] SourceIDs
    {
      get
      {
        if (_sourceIDs == null)
          return null;

        return _sourceIDs.ToArray();
      }
    }

    #endregion Public Properties
    
    #region Public Methods

    /// <summary>
    /// Site IDs are not listed: a fixed marker stands in for them, followed by each list as Name
    /// {items}, separated by single spaces.
    /// </summary>
    [Localizable(false)]
    public virtual void Description_add(StringBuilder sb)
    {
      sb.Append("?SiteIDs?");

      sb.Append(" ");

      Append(_channelIDs, "ChannelIDs", sb);

      sb.Append(" ");

      Append(_panelIDs, "PanelIDs", sb);

      sb.Append(" ");

      Append(_gatewayIDs, "GatewayIDs", sb);

      sb.Append(" ");

      Append(_sourceIDs, "SourceIDs", sb);
    }

    /// <summary>
    /// The two site-namespace keys that Matches uses for _siteIDs; NamespaceIdToSiteNamespaceId
    /// returns one of them.
    /// </summary>
    private const Int16 AcsNamespaceBase = 1;
    private const Int16 SiteNamespaceBase = 167;

    /// <summary>
    /// Sorts namespace IDs into two groups: the seven listed values give 167, and every other value
    /// gives 1. For example, 172 gives 167, while 1 or 100 gives 1.
    /// </summary>
    private static Int16 NamespaceIdToSiteNamespaceId(Int16 namespaceId)
    {
      switch (namespaceId)
      {
        case 170:
        case 172:
        case 182:
        case 184:
        case 186:
        case 209:
        case 210:
          return SiteNamespaceBase;
      }

      return AcsNamespaceBase;
    }

    /// <summary>
    /// Checks the filters in order and fails on the first miss; an empty or null filter passes its
    /// check. Fields that are not transaction fields are treated as namespace 1, so they take the
    /// non-site path and never reach the gateway check.
    /// </summary>
    public bool Matches(IAccessFilterFields fields)
    {
      if (fields == null)
        return false;

      var af = fields as IAccessTransactionFilterFields;
      Int16 siteNamespaceId = NamespaceIdToSiteNamespaceId((af != null) ? af.NamespaceID : (Int16)1);

      // Site IDs must be stored under the matching site-namespace key: if sites exist only under
      // key 1, any event that maps to 167 fails here.
      if (!Matches(_siteIDs, siteNamespaceId, fields.SiteID))
        return false;

      // Channel and panel filters apply only outside the site namespace.
      if ((siteNamespaceId != SiteNamespaceBase) && !Matches(_channelIDs, fields.ChannelID))
        return false;

      // A panel ID of 9999 skips the panel filter entirely.
      if ((fields.PanelID != 9999) && (siteNamespaceId != SiteNamespaceBase))
      {
        if (!Matches(_panelIDs, fields.PanelID))
          return false;
      }

      if ((af != null) && (siteNamespaceId == SiteNamespaceBase))
      {
        // -1 means no gateway could be derived, and the gateway filter is then skipped; namespaces
        // 170 and 209 fall into the default case and keep -1.
        Int16 gatewayId = -1;

        switch (af.NamespaceID)
        {
          // SourceDbId is the gateway ID from this NS
          case 172:
            gatewayId = af.SourceDBID;
            break;

          // SourceDbId is a linked device, so its parent node is the gateway
          case 182:
          case 184:
          case 186:
          case 210:
            // Looks up the parent node in a cached table; a device missing from it yields -1, so
            // the gateway filter is skipped rather than failing.
            gatewayId = EdgeDeviceIdToGatewayId.GetGatewayIdForEngageDevice(af.NamespaceID, af.SourceDBID);
            break;
          default:
            break;
        }

        if (gatewayId >= 0 && !Matches(_gatewayIDs, gatewayId))
          return false;
      }

      // The source filter applies to every event, whatever its namespace.
      if (!Matches(_sourceIDs, fields.SourceID))
        return false;

      return true;
    }

    /// <summary>
    /// Widens the target so it accepts whatever either spec accepts. When this spec has no filter
    /// in a category, the target's filter is cleared to unfiltered; when both have one, the IDs are
    /// unioned; when only this spec has one, the target stays unfiltered.
    /// </summary>
    public void AddTo(IAccessSubscriptionFilterSpec spec)
    {
      if (!HasSiteIDs)
      {
        spec.ClearSiteIDs();
      }
      else if (spec.HasSiteIDs)
      {
        foreach (KeyValuePair<Int16, List<Int16>> kvp in _siteIDs)
          spec.AddSiteID(kvp.Key, kvp.Value.ToArray());
      }

      if (!HasChannelIDs)
      {
        spec.ClearChannelIDs();
      }
      else if (spec.HasChannelIDs)
      {
        spec.AddChannelID(ChannelIDs);
      }

      if (!HasPanelIDs)
      {
        spec.ClearPanelIDs();
      }
      else if (spec.HasPanelIDs)
      {
        spec.AddPanelID(PanelIDs);
      }

      if (!HasGatewayIDs)
      {
        spec.ClearGatewayIDs();
      }
      else if (spec.HasGatewayIDs)
      {
        spec.AddGatewayID(GatewayIDs);
      }

      if (!HasSourceIDs)
      {
        spec.ClearSourceIDs();
      }
      else if (spec.HasSourceIDs)
      {
        spec.AddSourceID(SourceIDs);
      }
    }

    public virtual void Clear()
    {
      _siteIDs = null;
      _channelIDs = null;
      _panelIDs = null;
      _gatewayIDs = null;
      _sourceIDs = null;
    }

    /// <summary>
    /// Adds this spec's ID sets into the clone, merging them with what the clone already holds; the
    /// array overloads skip null sets, so empty categories stay unfiltered on the clone.
    /// </summary>
    public void Clone_add(AccessSubscriptionFilterSpecBase clone)
    {
      clone.AddChannelID(ChannelIDs);
      clone.AddPanelID(PanelIDs);
      clone.AddGatewayID(GatewayIDs);

      if (_siteIDs != null)
      {
        foreach (KeyValuePair<Int16, List<Int16>> kvp in _siteIDs)
          clone.AddSiteID(kvp.Key, kvp.Value.ToArray());
      }

      clone.AddSourceID(SourceIDs);
    }

    /// <summary>
    /// Repeated calls with the same namespace and ID store the ID once.
    /// </summary>
    public void AddSiteID(Int16 namespaceId, Int16 id)
    {
      AddItem(ref _siteIDs, namespaceId, id);
    }

    public void AddSiteID(Int16 namespaceId, Int16[] ids)
    {
      if (ids == null)
        return;

      foreach (Int16 id in ids)
        AddSiteID(namespaceId, id);
    }

    public void ClearSiteIDs()
    {
      _siteIDs = null;
    }

    public void AddChannelID(Int16 id)
    {
      AddItem(ref _channelIDs, id);
    }

    public void AddChannelID(Int16[] ids)
    {
      if (ids == null)
        return;

      foreach (Int16 id in ids)
        AddChannelID(id);
    }

    public void ClearChannelIDs()
    {
      _channelIDs = null;
    }

    public void AddPanelID(Int16 id)
    {
      AddItem(ref _panelIDs, id);
    }

    public void AddPanelID(Int16[] ids)
    {
      if (ids == null)
        return;

      foreach (Int16 id in ids)
        AddPanelID(id);
    }

    public void ClearPanelIDs()
    {
      _panelIDs = null;
    }

    public void AddGatewayID(Int16 id)
    {
      AddItem(ref _gatewayIDs, id);
    }

    public void AddGatewayID(Int16[] ids)
    {
      if (ids == null)
        return;

      foreach (Int16 id in ids)
        AddGatewayID(id);
    }

    public void ClearGatewayIDs()
    {
      _gatewayIDs = null;
    }

    public void AddSourceID(Int16 id)
    {
      AddItem(ref _sourceIDs, id);
    }

    public void AddSourceID(Int16[] ids)
    {
      if (ids == null)
        return;

      foreach (Int16 id in ids)
        AddSourceID(id);
    }

    public void ClearSourceIDs()
    {
      _sourceIDs = null;
    }

    #endregion Public Methods
    #region Protected Methods

    /// <summary>
    /// Same test as IsUnfiltered: the list is null or has no items.
    /// </summary>
    protected static bool GetIsEmpty<T>(List<T> list)
    {
      return ((list == null) || (list.Count < 1));
    }

    protected static bool GetIsEmpty<TA, TB>(Dictionary<TA, List<TB>> dict)
    {
      return ((dict == null) || !dict.Any());
    }

    [Localizable(false)]
    protected static void Append<T>(List<T> list, [Localizable(false)] String listName, StringBuilder sb)
    {
      sb.Append(listName);
      sb.Append(" {");
      sb.Append(TextHelper.Instance.Delimit(list));
      sb.Append("}");
    }

    protected static bool Matches<T>(List<T> list, T id)
    {
      if (IsUnfiltered(list))
        return true;

      return list.Contains(id);
    }

    /// <summary>
    /// An empty dictionary accepts every key; otherwise a missing key rejects, even when other keys
    /// hold the same ID.
    /// </summary>
    protected static bool Matches<TA, TB>(Dictionary<TA, List<TB>> dict, TA key, TB id)
    {
      if (GetIsEmpty(dict))
        return true;

      if (!dict.ContainsKey(key))
        return false;

      List<TB> list = dict[key];

      return list.Contains(id);
    }

    protected static bool IsUnfiltered<T>(List<T> list)
    {
      return ((list == null) || (list.Count == 0));
    }

    /// <summary>
    /// Taken by ref so that a list created on first use is stored back into the caller's field.
    /// Keeps insertion order and drops duplicates; for example, adding 5, 3, 5 leaves [5, 3].
    /// </summary>
    protected static void AddItem<T>(ref List<T> list, T item)
    {
      if (list == null)
        list = new List<T>();

      if (!list.Contains(item))
        list.Add(item);
    }

    /// <summary>
    /// Creates the dictionary and the key's list on demand, then adds the item once per key; the
    /// same ID may appear under different keys.
    /// </summary>
    protected static void AddItem<TA, TB>(ref Dictionary<TA, List<TB>> dict, TA key, TB item)
    {
      if (dict == null)
        dict = new Dictionary<TA, List<TB>>();

      if (!dict.ContainsKey(key))
        dict.Add(key, new List<TB>());

      List<TB> list = dict[key];

      if (!list.Contains(item))
        list.Add(item);
    }

    /// <summary>
    /// The reply-type members cast this instance to AccessHardwareStatusFilterSpec and delegate to
    /// it, so they succeed only when the runtime object is of that type.
    /// </summary>
    public bool HasReplyTypes
    {
      get { return ((AccessHardwareStatusFilterSpec)(Object) this).HasReplyTypes; }
    }

    public void AddReplyType(MercurySCPReplyType replyType)
    {
      ((AccessHardwareStatusFilterSpec)(Object) this).AddReplyType(replyType);
    }

    public void AddReplyType(MercurySCPReplyType[] replyTypes)
    {
      ((AccessHardwareStatusFilterSpec)(Object) this).AddReplyType(replyTypes);
    }

    public void ClearReplyTypes()
    {
      ((AccessHardwareStatusFilterSpec)(Object)this).ClearReplyTypes();
    }
    
    /// <summary>
    /// Hardware-status fields go through the same Matches logic, so the object must also implement
    /// IAccessFilterFields for the cast to succeed.
    /// </summary>
    public bool Matches(IAccessHardwareStatusFilterFields fields)
    {
      return Matches((IAccessFilterFields)fields);
    }
    
    /// <summary>
    /// Uses the same widening merge as the subscription AddTo; the target must also implement
    /// IAccessSubscriptionFilterSpec.
    /// </summary>
    public void AddTo(IAccessHardwareStatusFilterSpec spec)
    {
      AddTo((IAccessSubscriptionFilterSpec) spec);
    }
    #endregion Protected Methods
  }

  #endregion AccessSubscriptionFilterSpecBase
}
