/*
 * Keeps the in-memory list of global control point groups and creates new ones on request. Each
 * constructor fills the list straight away: one reads from an existing link node, the other reads
 * or creates the node under a parent using the "GlobalGroups" lookup key. AddChild asks the system
 * database for the next free global ID in the ControlPointGlobal namespace, then builds the group
 * and appends it. Deleting children is inherited from GlobalGroupCollection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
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

namespace TelmeVan.AccessUI.Collections.Global
{
    public class ControlPointGlobalCollection : GlobalGroupCollection
    {
        #region constructors

        public ControlPointGlobalCollection(LinkNode nodeCurrent, int maxIndex)
          : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public ControlPointGlobalCollection(short databaseId, object parent)
          : base(databaseId, parent, "GlobalGroups")
        {
            ReadCreateIfAbsent();
        }

        #endregion

        #region properties

        /// <summary>
        /// Hides the base indexer so callers get a ControlPointGlobal directly; reading an entry of
        /// any other type throws InvalidCastException.
        /// </summary>
        public new ControlPointGlobal this[int index]
        {
            get
            {
                return (ControlPointGlobal)List[index];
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
            ControlPointGlobal oControlPointGlobal = null;
            try
            {
                using (TelmeVan.Premisys.PremisysDataContext context =  
                           new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The NameSpace_ID whose UI_ID equals the full type name of ControlPointGlobal
                    // is passed to the stored procedure, and only its first returned row is used.
                    var result = context.ID_GetNextGlobalDatabaseID(context.NameSpaces.Where(namespaces => namespaces.UI_ID == typeof(ControlPointGlobal).ToString()).Select(namespaces => namespaces.NameSpace_ID).FirstOrDefault()).FirstOrDefault();

                    // -1 means no ID is available: nothing is added and the method returns null.
                    if (result.NextDatabaseID != -1)
                    {
                        oControlPointGlobal = new ControlPointGlobal((short)result.NextDatabaseID, this);
                        Add(oControlPointGlobal);
                    }
                }
            }
            catch (IDDataException oEx)
            {
                // Rethrows with the original stack only when the handler says so; otherwise the
                // method returns null.
                if (AppContext.One.ExHandler.Handle(oEx))
                    throw;
            }
            catch (Exception oEx)
            {
                // Any other failure is wrapped in AccessAddChildException with the original kept
                // as the inner exception.
                var oExNew = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, oEx);
                if (AppContext.One.ExHandler.Handle(oExNew))
                    throw oExNew;
            }

            return oControlPointGlobal;

        }
        #endregion    
    }
}
