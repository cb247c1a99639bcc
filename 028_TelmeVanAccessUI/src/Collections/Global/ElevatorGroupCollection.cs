/*
 * Holds the global elevator groups below a node and creates new ones. The node-based constructor
 * reads the existing children, and the parent-based one reads or creates the node with the
 * "GlobalGroups" key. AddChild finds the NameSpace_ID registered for ElevatorGroup, asks the
 * system database for the next global database ID there, and appends an ElevatorGroup carrying it.
 * Deleting is inherited from GlobalGroupCollection.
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
    public class ElevatorGroupCollection : GlobalGroupCollection
    {
        #region constructors

        public ElevatorGroupCollection(LinkNode nodeCurrent, int maxIndex)
          : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public ElevatorGroupCollection(short databaseId, object parent)
          : base(databaseId, parent, "GlobalGroups")
        {
            ReadCreateIfAbsent();
        }

        #endregion

        #region properties

        /// <summary>
        /// Replaces the base indexer to return ElevatorGroup; an entry of another type makes the
        /// getter throw InvalidCastException.
        /// </summary>
        public new ElevatorGroup this[int index]
        {
            get
            {
                return (ElevatorGroup)List[index];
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
            ElevatorGroup oElevatorGroup = null;
            try
            {
                using (TelmeVan.Premisys.PremisysDataContext context =
                           new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The namespace row is matched on the full type name of ElevatorGroup, and
                    // only the first row of the stored procedure's result is read.
                    var result = context.ID_GetNextGlobalDatabaseID(context.NameSpaces.Where(namespaces => namespaces.UI_ID == typeof(ElevatorGroup).ToString()).Select(namespaces => namespaces.NameSpace_ID).FirstOrDefault()).FirstOrDefault();

                    // -1 signals that no ID is free; the group is then not created and the method
                    // returns null.
                    if (result.NextDatabaseID != -1)
                    {
                        oElevatorGroup = new ElevatorGroup((short)result.NextDatabaseID, this);
                        Add(oElevatorGroup);
                    }
                }
            }
            catch (IDDataException oEx)
            {
                // The handler decides; a true result rethrows the original exception with its
                // stack intact.
                if (AppContext.One.ExHandler.Handle(oEx))
                    throw;
            }
            catch (Exception oEx)
            {
                // Any other exception becomes an AccessAddChildException carrying the original as
                // its inner exception; null is returned if it is not rethrown.
                var oExNew = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, oEx);
                if (AppContext.One.ExHandler.Handle(oExNew))
                    throw oExNew;
            }

            return oElevatorGroup;

        }
        #endregion
    }
}
