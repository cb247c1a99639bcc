/*
 * Manages the photo recall configurations shown under the access tree and main toolbar. The
 * collection is filled from the PhotoRecallConfigs table through a PremisysDataContext on the
 * system connection string. Each entry is built from its ID alone. MenuMask counts the
 * configurations in the database rather than in the list, and chooses visibility flags from that
 * count. AddChild allocates the next PhotoRecallConfig_ID and converts it to a short for the new
 * configuration.
 */
using System;
using System.Linq;
using System.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.Extensions;
using TelmeVan.Data;
using TelmeVan.AccessUI.AdminToolbar.AccessTreeControl;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    public class PhotoRecallCollection : AccessBOCollection
    {
        /// <summary>
        /// Constructor for done from main menu tool bar.
        /// </summary>
        /// <param name="nodeCurrent"></param>
        /// <param name="maxIndex"></param>
        public PhotoRecallCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        /// <summary>
        /// Constructor for done from Access Tree
        /// </summary>
        /// <param name="parentId"></param>
        /// <param name="parent"></param>
        public PhotoRecallCollection(int parentId, object parent)
            : base(parentId, parent, "PhotoRecallConfigurations")
        {
            // The access tree constructor reads with a create fallback, while the toolbar
            // constructor above only reads.
            ReadCreateIfAbsent();
        }

        public PhotoRecallConfiguration this[int index]
        {
            get
            {
                return ((PhotoRecallConfiguration)List[index]);
            }
            set
            {
                List[index] = value;
            }
        }

        public override int MenuMask
        {
            get
            {
                int mask = 0;
                int maxIndex = 0;

                try
                {
                    using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        // Counts rows in the database, so the mask can differ from this
                        // collection's Count.
                        maxIndex = dataContext.PhotoRecallConfigs.Select(prConfig => prConfig.PhotoRecallConfig_ID).Count();
                    }
                    // A count of 0 hides Edit; exactly 256 hides Rename and Delete; every other
                    // count, such as 1 or 300, makes all actions visible.
                    switch (maxIndex)
                    {
                        case 0:
                            {
                                mask = (int)ObjectVisibility.HideFromEdit;
                                break;
                            }
                        case 256:
                            {
                                mask = (int)ObjectVisibility.HideFromRename + (int)ObjectVisibility.HideFromDelete;
                                break;
                            }
                        default:
                            {
                                mask = (int)ObjectVisibility.AlwaysVisible;
                                break;
                            }
                    }
                }
                catch
                {
                    // Nothing
                }
                
                // Any exception in the query or switch is swallowed and leaves mask at 0.
                return mask;
            }
        }

        public override object AddChild()
        {
            PhotoRecallConfiguration configuration = null;

            try
            {
                int index = -1;

                index = FindNextDatabaseID("PhotoRecallConfig", "PhotoRecallConfig_ID");
                if (index != -1)
                {
                    // Convert.ToInt16 throws OverflowException above 32767; the general catch
                    // below wraps that in AccessAddChildException.
                    configuration = new PhotoRecallConfiguration(System.Convert.ToInt16(index), this);
                    this.Add(configuration);
                }
            }
            catch (IDDataException e5)
            {
                if (AppContext.One.ExHandler.Handle(e5))
                {
                    throw;
                }
            }
            catch (Exception e6)
            {
                e6.WriteToTrace();
                IDDataException e7 = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, e6);
                if (AppContext.One.ExHandler.Handle(e7))
                {
                    throw e7;
                }
            }

            return configuration;
        }

        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The query is deferred and runs when enumerated, so the foreach must stay inside
                // the using block while db is still open.
                var configs = db.PhotoRecallConfigs.Select(pr => pr.PhotoRecallConfig_ID);

                foreach (var item in configs)
                {
                    // Each configuration is created from its ID with this collection as parent, in
                    // the order the query returns.
                    this.Add(new PhotoRecallConfiguration(item, this));    
                }
            }
        }
    }
}
