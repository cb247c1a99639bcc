/*
 * Lists every site in the database and creates new ones. The node constructor reads at once.
 * Reading fetches the site ids in ascending order and builds one Site per id. AddChild takes the
 * next free id from the Site table and adds the new site. Errors while adding go to the
 * application exception handler, which decides whether they are thrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The sites at the top of the hardware tree.
    /// </summary>
    public class SiteCollection : AccessBOCollection
    {
        public SiteCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public new Site this[int index]
        {
            get { return (Site)List[index]; }
            set { List[index] = value; }
        }

        /// <summary>Creates a new site, with its channels, and adds it to the collection.</summary>
        public override object AddChild()
        {
            Site newSite = null;
            try
            {
                // When -1 comes back, no site is built and null is returned.
                int id = FindNextDatabaseID("Site", "Site_ID");
                if (id != -1)
                {
                    newSite = new Site(id, this);
                    Add(newSite);
                }
            }
            catch (IDDataException idEx)
            {
                // The original IDDataException is rethrown only when the handler asks for it.
                // Otherwise null or the built site is returned.
                if (AppContext.One.ExHandler.Handle(idEx))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var idOpEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
                if (AppContext.One.ExHandler.Handle(idOpEx))
                    throw idOpEx;
            }
            return newSite;
        }

        /// <summary>Loads every site with its base record.</summary>
        protected override void ReadCollectionObjects(System.Data.SqlClient.SqlConnection connection)
        {
            List<short> siteIds;
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The ids are read in ascending order, and the context is disposed before the Site
                // objects are constructed.
                siteIds = context.Sites.Select(site => site.SITE_ID).OrderBy(id => id).ToList();
            }
            foreach (var siteId in siteIds)
                Add(new Site(siteId, 0, this));
        }
    }
}
