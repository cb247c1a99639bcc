/*
 * Describes a photo recall subscription as a specification type plus transaction filter specs
 * keyed either by Guid or by Int16 ID. Both maps start empty, and callers fill them through the
 * public setters or the dictionaries themselves.
 */
using System;
using System.Collections.Generic;
using TelmeVan.Premisys;
using TelmeVan.Access.Eventing.Transactions;

namespace TelmeVan.Access.Eventing.PhotoRecall
{
  [Serializable]
  public class AccessPhotoRecallSubscriptionFilterSpec
  {
    public PhotoRecallFilterSpecType SpecificationType { get; set; }

    public Dictionary<Guid, AccessTransactionSubscriptionFilterSpec> MapGuidToTransactionFilterSpec { get; set; }
    public Dictionary<Int16, AccessTransactionSubscriptionFilterSpec> MapIdToTransactionFilterSpec { get; set; }

    public AccessPhotoRecallSubscriptionFilterSpec()
    {
      MapGuidToTransactionFilterSpec = new Dictionary<Guid, AccessTransactionSubscriptionFilterSpec>();
      MapIdToTransactionFilterSpec = new Dictionary<Int16, AccessTransactionSubscriptionFilterSpec>();
    }
  }
}
