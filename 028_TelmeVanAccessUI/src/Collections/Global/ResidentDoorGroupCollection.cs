using System;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Resolver;
using Constant = TelmeVan.Access.Common.Constant;
using ResidentDoorGroup = TelmeVan.AccessUI.Objects.Global.ResidentDoorGroup;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Collection of resident door groups, stored under the "GlobalGroups" node; each new group
    /// takes the next free global database number for its namespace.
    /// </summary>
    public class ResidentDoorGroupCollection : GlobalGroupCollection
    {
        #region Constructors

        /// <summary>
        /// MANDATORY: Used for lazy initializing - creating a children where 
        /// only a linkNode is given and collection child object have not been
        /// instantiated yet
        /// </summary>
        /// <param name="nodeCurrent">a link that references this collection node</param>
        /// <param name="maxIndex">a type of collection (access, input or output)</param>
        public ResidentDoorGroupCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            // Lazy path: the node already exists, so only the children are read in.
            Read();
        }

        /// <summary>
        /// MANDATORY: Used for instantiating object with data (and eventually create
        /// objects if they do not exist) so this collection can also be parent
        /// (linkNode should not to be created)
        /// </summary>
        /// <param name="databaseId">database controller Id</param>
        /// <param name="parent">Parent object</param>
        public ResidentDoorGroupCollection(Int16 databaseId, Object parent)
            : base(databaseId, parent, "GlobalGroups")
        {
            // Data path: reads the children and creates any that are absent, so this collection
            // can itself act as a parent.
            ReadCreateIfAbsent();
        }

        /// <summary>
        /// MANDATORY: Default constructor used to create "collection" as template
        /// always return empty instance of collection
        /// </summary>
        public ResidentDoorGroupCollection()
            : base(0, null, "GlobalGroups")
        {
        }

        #endregion

        #region Overrides of LinkNodeEditableCollection

        /// <summary>
        /// Adds a new child to a collection. 
        /// Usually, this is called only if the user explicitly chooses to add a new child.
        /// All methods in this function should call the base.Add after creating 
        /// the new child item. See the LinkNodeEditableCollection class for more details.
        /// </summary>
        public override object AddChild()
        {
            ResidentDoorGroup addedChild = null;
            try
            {
                using (PremisysDataContext _context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Looks up the namespace registered for ResidentDoorGroup; if none matches,
                    // FirstOrDefault yields 0 and that value is passed on unchanged.
                    Int16 nameSpaceId =
                        _context.NameSpaces.Where(namespaces =>
                            namespaces.UI_ID == typeof(ResidentDoorGroup).ToString()).Select(namespaces =>
                                namespaces.NameSpace_ID).FirstOrDefault();
                    // First() throws when the procedure returns no row; that lands in the general
                    // catch and is wrapped as an add-child failure.
                    Int32 nextDatabaseId = _context
                        .ID_GetNextGlobalDatabaseID(nameSpaceId).First().NextDatabaseID;
                    // -1 means no free number remains; then nothing is added and null is returned.
                    if (nextDatabaseId != -1)
                    {
                        addedChild = new ResidentDoorGroup(nextDatabaseId, this);
                        base.Add(addedChild);
                    }
                }
            }
            catch (IDDataException dataExeception)
            {
                // Data errors are passed on as they are; they are rethrown only when the handler
                // asks for it, otherwise the method returns null.
                if (AppContext.One.ExHandler.Handle(dataExeception))
                {
                    throw;
                }
            }
            catch (Exception exception)
            {
                // Traced before wrapping, so the original failure is kept even when the handler
                // swallows the wrapped exception.
                exception.WriteToTrace();
                AccessAddChildException childException =
                    new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, exception);
                if (AppContext.One.ExHandler.Handle(childException))
                {
                    throw childException;
                }
            }
            return addedChild;
        }
        #endregion
    }
}
