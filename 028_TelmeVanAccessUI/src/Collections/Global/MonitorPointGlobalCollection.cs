/*
 * Holds a node's monitor point global groups and creates new ones. AddChild finds the namespace
 * for MonitorPointGlobal, asks the database for the next free global id and adds a group under
 * that id.
 */
using System;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Access.Common;
using System.Linq;
using TelmeVan.Common;
using TelmeVan.Premisys;
using TelmeVan.Data;

namespace TelmeVan.AccessUI.Collections.Global
{
    public class MonitorPointGlobalCollection : StatusableGlobalGroupCollection
    {
        // constructors
        public MonitorPointGlobalCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
            Read(); 
        }

        public MonitorPointGlobalCollection(short databaseId, object parent) : base(databaseId, parent, "GlobalGroups")
        {
            ReadCreateIfAbsent();
        }

        public MonitorPointGlobal this[int index]
        {
            get { return (MonitorPointGlobal) this.List[index]; }
            set { this.List[index] = value; }
        }
        // methods
        public override object AddChild()
        {
            MonitorPointGlobal mpG = null;
            try
            {
                using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The namespace is matched on the full type name of MonitorPointGlobal as
                    // stored in UI_ID.
                    var nameSpaceId = (from namespaces in dc.NameSpaces
                                       where namespaces.UI_ID == (typeof(MonitorPointGlobal).ToString())
                                       select namespaces.NameSpace_ID).FirstOrDefault();

                    int id = dc.ID_GetNextGlobalDatabaseID(nameSpaceId).FirstOrDefault().NextDatabaseID;
                    // An id of -1 means none was handed out, so nothing is added and null is
                    // returned.
                    if (id != -1)
                    {
                        mpG = new MonitorPointGlobal((short)id, this);
                        base.Add(mpG);
                    }
                }
            }
            catch (IDDataException ex)
            {
                // ID errors reach the handler unchanged and are rethrown only when it returns
                // true; other errors are wrapped in AccessAddChildException first. If nothing is
                // rethrown, the method returns null.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                AccessAddChildException addException = new AccessAddChildException(
                    Constant.ExceptionFailAccessBoCollectionAddChild,
                    ex);
                if (AppContext.One.ExHandler.Handle(addException))
                    throw addException;
            }

            return mpG;
        }
    }
}
