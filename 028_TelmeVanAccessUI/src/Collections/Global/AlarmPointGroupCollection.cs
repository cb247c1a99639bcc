/*
 * Adds alarm point groups with ids from the global id sequence. AddChild finds the namespace whose
 * UI_ID is the full type name of AlarmPointGroup and asks the database for the next id in it. When
 * the id is not -1, it builds the group and adds it. An IDDataException goes straight to the
 * handler. Other exceptions are wrapped in AccessAddChildException. Either one is rethrown only
 * when the handler asks, otherwise null is returned.
 */
using System;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Data;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Alarm point groups; new groups get their database id from the global id sequence for the
    /// alarm point group's namespace.
    /// </summary>
    public class AlarmPointGroupCollection : MonitorPointGlobalCollection
    {
        public AlarmPointGroupCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
        }

        public AlarmPointGroupCollection(short databaseId, object parent) : base(databaseId, parent)
        {
        }

        public override object AddChild()
        {
            AlarmPointGroup group = null;
            try
            {
                using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // FirstOrDefault gives 0 when no namespace row matches, and that 0 is passed
                    // on to the id query.
                    var nameSpaceId = (from namespaces in dc.NameSpaces
                                       where namespaces.UI_ID == typeof(AlarmPointGroup).ToString()
                                       select namespaces.NameSpace_ID).FirstOrDefault();

                    int id = dc.ID_GetNextGlobalDatabaseID(nameSpaceId).FirstOrDefault().NextDatabaseID;
                    // An id of -1 means no id could be allocated; then nothing is added.
                    if (id != -1)
                    {
                        // The id is narrowed to short for the group's database id.
                        group = new AlarmPointGroup((short)id, this);
                        Add(group);
                    }
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                AccessAddChildException addException = new AccessAddChildException(
                    Constant.ExceptionFailAccessBoCollectionAddChild, ex);
                if (AppContext.One.ExHandler.Handle(addException))
                    throw addException;
            }

            // Null when no id was allocated or when the handler absorbed a failure.
            return group;
        }
    }
}
