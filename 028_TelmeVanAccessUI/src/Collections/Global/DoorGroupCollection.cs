/*
 * Holds the global door groups under a node and adds new ones. Both constructors load at once:
 * Read takes an existing link node, and ReadCreateIfAbsent works under a parent with the
 * "GlobalGroups" key. To add a group, AddChild looks up the DoorGroup namespace, asks the system
 * database for that namespace's next global ID, and appends a DoorGroup built with it. Deletion of
 * all children comes from GlobalGroupCollection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Common;
using LogHelper;
using TelmeVan.AccessUI.Exceptions;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Shared.Properties;
using TelmeVan.Data;
using TelmeVan.DataAdapter.Shared;
using GroupResult = TelmeVan.Premisys.CreateOrUpdateGlobalGroupResult;
using TypeResult = TelmeVan.Premisys.ID_GetNextGlobalDatabaseIDResult;

namespace TelmeVan.AccessUI.Collections.Global
{
    public class DoorGroupCollection: GlobalGroupCollection
    {
        #region constructors

        public DoorGroupCollection(LinkNode nodeCurrent, int maxIndex)
          : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public DoorGroupCollection(short databaseId, object parent)
          : base(databaseId, parent, "GlobalGroups")
        {
            ReadCreateIfAbsent();
        }

        #endregion

        #region properties

        /// <summary>
        /// Typed view of the base list; reading a slot that does not hold a DoorGroup throws
        /// InvalidCastException.
        /// </summary>
        public new DoorGroup this[int index]
        {
            get
            {
                return (DoorGroup)List[index];
            }

            set
            {
                List[index] = value;
            }
        }

        #endregion

        #region public functions

        public override object AddChild()
        {
            DoorGroup oDoorGroup = null;
            try
            {
                using (TelmeVan.Premisys.PremisysDataContext context =
                           new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // This collection calls First rather than FirstOrDefault, so an empty
                    // stored-procedure result throws InvalidOperationException, which the general
                    // catch below wraps.
                    var result = context.ID_GetNextGlobalDatabaseID(context.NameSpaces.Where(namespaces => namespaces.UI_ID == typeof(DoorGroup).ToString()).Select(namespaces => namespaces.NameSpace_ID).FirstOrDefault()).First();


                    // On -1 no group is created and null is returned.
                    if (result.NextDatabaseID != -1)
                    {
                        oDoorGroup = new DoorGroup((short)result.NextDatabaseID, this);
                        Add(oDoorGroup);
                    }
                }
            }
            catch (IDDataException oEx)
            {
                // Data-layer errors reach the handler unchanged and are rethrown only when the
                // handler asks.
                if (AppContext.One.ExHandler.Handle(oEx))
                    throw;
            }
            catch (Exception oEx)
            {
                // Everything else is wrapped in AccessAddChildException, and if the handler does
                // not rethrow, null is returned.
                var oExNew = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, oEx);
                if (AppContext.One.ExHandler.Handle(oExNew))
                    throw oExNew;
            }

            return oDoorGroup;

        }
        #endregion
    }
}
