/*
 * Holds image indices and localized text for lock states, both keyed by short state tags, with
 * several tags sharing one icon index. It also keeps a dictionary of lock nodes fetched from a
 * service client. The constructor fills that dictionary with a service call. Subscribing to change
 * notifications is a separate step.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan;
using TelmeVan.BusinessObject;
using TelmeVan.Extensions;
using TelmeVan.Data;
using TelmeVan.Premisys;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ChangeNotification;
using System.ServiceModel;
using TelmeVan.Access.Objects;
using TelmeVan.Utilities;
using TelmeVan.WcfClient;

namespace TelmeVan.AccessUI
{
   public class EngageMonitor
   {
      #region Constants

      /// <summary>
      /// The unknown state image index
      /// </summary>
      public const Int32 StateUnknown = 117;

      /// <summary>
      /// The insecure state image index
      /// </summary>
      public const Int32 StateInsecure = 119;

      /// <summary>
      /// The offline state image index
      /// </summary>
      public const Int32 StateOffline = 123;

      /// <summary>
      /// Map of icon images to state.
      /// </summary>
      [Localizable(false)]
      public static readonly Dictionary<String, Int32> StateIconDictionary = new Dictionary<String, Int32>
         {
            { "sec", 118 },
            { "pass", 126 },
            { "momUnlck", 129 },
            { "frznSec", 128 },
            { "frznPass", 129 },
            { "dne", 129 }
         };

      /// <summary>
      /// Map of state text to XML state tag.
      /// </summary>
      [Localizable(false)]
      public static readonly Dictionary<String, String> StateTextDictionary = new Dictionary<String, String>
         {
            { "sec", ResUI.StateSecure },
            { "pass", ResUI.StatePassage },
            { "momUnlck", ResUI.StateMomentaryUnlock },
            { "frznSec", ResUI.StateFreezeSecure },
            { "frznPass", ResUI.StateFreezePassage },
            { "dne", ResUI.StateDne }
         };

      #endregion

      /// <summary>
      /// List of locks
      /// </summary>
      public Dictionary<string, Node> LockDictionary { get; private set; }

      /// <summary>
      /// An exception from the service call propagates out of the constructor.
      /// </summary>
      public EngageMonitor()
      {
         LoadLockDictionary();
      }

      /// <summary>
      /// Unsubscribe runs before Subscribe on the newly obtained client. The client is kept in the
      /// field, which stays null until this method runs.
      /// </summary>
      public void InitializeChangeNotificationService(IChangeNotificationServiceCallback callback)
      {
         _changeNotificationService = ChangeNotificationServiceClientFactory.One.GetServiceWithCallBack(callback);
         _changeNotificationService.Unsubscribe();
         _changeNotificationService.Subscribe();
      }

      /// <summary>
      /// Replaces LockDictionary with the service result instead of merging. The using block
      /// disposes the client whether the call returns or throws.
      /// </summary>
      public void LoadLockDictionary()
      {
         using (var cornwallServiceClient = ServiceClientHelper.GetCornwallServiceClient())
         {
            LockDictionary = cornwallServiceClient.GetEngageNodeDictionary();
         }
      }

      private IChangeNotificationService _changeNotificationService;

   }
}
