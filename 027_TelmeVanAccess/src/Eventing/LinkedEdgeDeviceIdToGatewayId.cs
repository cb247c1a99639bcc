using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;

namespace TelmeVan.Access.Eventing
{
  public class LinkedEdgeDeviceIdToGatewayId
  {
    // Efficiently convert a linked edge panel ID to a gateway ID
    // by caching a dictionary that maps an (NS, Node ID) => (Parent Node ID)
    private readonly CacheFunctionReturnValueWithTimeout<Dictionary<Tuple<short, short>, short>> _cacheGatewayIds;

    public LinkedEdgeDeviceIdToGatewayId()
    {
      // The map is rebuilt from the database at most once per five minutes, so a node added or
      // re-parented in that window is not seen until the cache times out.
      var timeout = TimeSpan.FromMinutes(5);
      _cacheGatewayIds = new CacheFunctionReturnValueWithTimeout<Dictionary<Tuple<short, short>, short>>(timeout, LoadGatewayIds);
    }

    /// <summary>
    /// Returns -1 when the (namespace, node) pair is not in the cached map; callers treat a
    /// negative result as no gateway and skip the gateway filter.
    /// </summary>
    public short GetGatewayIdForEngageDevice(short namespaceId, short sourceDbid)
    {
      var key = Tuple.Create(namespaceId, sourceDbid);

      // Return the Parent ID for this device ID if we find it
      if (_cacheGatewayIds.Get().TryGetValue(key, out var gatewayId))
      {
        return gatewayId;
      }

      // If not found, then it may be a Silk device for which we don't need to map
      return -1;
    }

    /// <summary>
    /// Runs inside the cache, so one query covers all lookups until the timeout; the whole table
    /// slice is loaded into memory.
    /// </summary>
    private Dictionary<Tuple<short, short>, short> LoadGatewayIds()
    {
      using (var dataContext =
        new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
      {
        // Nodes that need to be mapped are workstations (210), browsers (212), legacy gateways (182, 184, 186)
        var candidateNodes = dataContext.Nodes.Where(n =>
          n.NameSpace_ID == NameSpaceIdEnum.LinkedSchlageControl || n.NameSpace_ID == NameSpaceIdEnum.LinkedNdeLock || n.NameSpace_ID == NameSpaceIdEnum.LinkedLELock || n.NameSpace_ID == NameSpaceIdEnum.LinkedRmruLock ||
          n.NameSpace_ID == NameSpaceIdEnum.LinkedCteLock);
        // Candidate nodes with no parent are left out of the map, and a duplicate
        // (namespace, node) pair would make ToDictionary throw, failing the whole load.
        return candidateNodes.Where(p => p.Parent_Node_ID.HasValue).Select(p =>
            new KeyValuePair<Tuple<short, short>, short>(Tuple.Create(p.NameSpace_ID, p.Node_ID),
              p.Parent_Node_ID.Value)).AsEnumerable()
          .ToDictionary(kvp => kvp.Key,
            kvp => kvp.Value);
      }
    }
  }
}
