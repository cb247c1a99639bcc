using System.Windows.Forms;
using TelmeVan.BusinessObject;
using TelmeVan.Access.Common;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.Common.Diagnostics;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
   /// <summary>
   /// Represents a collection of access assets.
   /// </summary>
   public class AssetCollection : AccessBOCollection
   {
      #region Constructors

      /// <summary>
      /// Creates a new instance of <see cref="AssetCollection"/>
      /// initializing the supplied values.
      /// </summary>
      /// <param name="nodeCurrent">Reference to the <see cref="LinkNode"/> associated
      /// with this <see cref="AssetCollection"/>.</param>
      public AssetCollection(LinkNode nodeCurrent, int maxIndex)
         : base(nodeCurrent, maxIndex)
      {
         Read();
      }
      #endregion

      #region Published Properties

      /// <summary>
      /// Gets the menu mask for the object.
      /// </summary>
      /// <value>The menu mask.</value>
      /// <remarks>
      /// The mask is a bitwise pattern reflecting the choices context menus when an object is
      /// right-clicked in the object tree.
      /// </remarks>
      public override int MenuMask
      {
         get
         {
            return (int)tDataMenuMask.IDDataNoPropertyMenu;
         }
      }

      /// <summary>
      /// Gets the collection of holidays.
      /// </summary>
      /// <value>The collection of holidays.</value>
      public HolidayCollection Holidays
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<HolidayCollection>(_linkNode);
         }
      }

      /// <summary>
      /// Gets the collection of time zones.
      /// </summary>
      /// <value>The collection of time zones.</value>
      public TimeZoneCollection TimeZones
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<TimeZoneCollection>(_linkNode);
         }
      }

      /// <summary>
      /// Gets the collection of access areas.
      /// </summary>
      /// <value>The collection of access areas.</value>
      public AccessAreaCollection AccessAreas
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<AccessAreaCollection>(_linkNode);
         }
      }

      /// <summary>
      /// Gets the collection of card formats.
      /// </summary>
      /// <value>The collection of card formats.</value>
      public CardFormatCollection CardFormats
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<CardFormatCollection>(_linkNode);
         }
      }

      /// <summary>
      /// Gets the collection of maps.
      /// </summary>
      /// <value>The collection of maps.</value>
      public MapCollection Maps
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<MapCollection>(_linkNode);
         }
      }

      /// <summary>
      /// Gets the collection of icons.
      /// </summary>
      /// <value>The collection of icons.</value>
      public IconCollection Icons
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<IconCollection>(_linkNode);
         }
      }

      public CardDatabaseCollection CardDatabases
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<CardDatabaseCollection>(_linkNode);
         }
      }

      public UserLevelCollection UserLevels
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<UserLevelCollection>(_linkNode);
         }
      }

      public AlarmAckInstructionCollection AlarmAckInstructions
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<AlarmAckInstructionCollection>(_linkNode);
         }
      }

      public AlarmAckPriorityCollection AlarmAckPriorities
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<AlarmAckPriorityCollection>(_linkNode);
         }
      }

      public AlarmAckSavedResponseCollection AlarmAckResponses
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<AlarmAckSavedResponseCollection>(_linkNode);
         }
      }

      public AlarmAckTriggerCollection AlarmAckTriggers
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<AlarmAckTriggerCollection>(_linkNode);
         }
      }

      /// <summary>
      /// Gets the photo recall collection.
      /// </summary>
      /// <value>The photo recall configurations</value>
      public PhotoRecallCollection PhotoRecallConfigurations
      {
         get
         {
            return LinkNodeManager.GetCollectionFromChildren<PhotoRecallCollection>(_linkNode);
         }
      }
      #endregion
   }
}
