using System.Collections.Generic;
using System.Data.Linq;
using System.Linq;
using TelmeVan;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI;
using TelmeVan.AccessUI.PropertiesDialogs.Global;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// Building is not an official hardware component, but is a way to group
    /// hardware together to provide a higher level device. There are building groups that can be used to
    /// get a covenient view of a collection of buildings. The building status will be calculated based on
    /// the overall condition of its members. Like a device map, building status will also be controlled via
    /// three different display settings. 
    /// </summary>
    public class Building : AccessBO
    {
        /// <summary>
        /// The building id is the node id of the business object.
        /// </summary>
        public short BuildingId { get { return _nodeId; } }
        public List<BuildingMember> BuildingMembers { get; set; }
        public override PropertiesBase GetPropertiesDialog()
        {
            return new BuildingProperties( this );
        }

        public Building(LinkNode linkNode) : base(linkNode)
        {
            this.BuildingMembers = new List<BuildingMember>();
            // Members are replaced by Read, which loads them from BuildingMembers.
            this.Read();
        }

        public Building(short databaseId, object parent) : base((int)databaseId, parent)
        {
            this.BuildingMembers = new List<BuildingMember>();
            // The list is set first so ReadCreateIfAbsent always finds a non-null collection.
            ReadCreateIfAbsent();
        }

        public override void Create()
        {
            // Parent must be an AccessBOCollection, otherwise the cast throws.
            string description = ((AccessBOCollection)this.Parent).ChildName;
            // For example, child name "Building" and id 5 give "Building(ID: 5)".
            Name = string.Format("{0}{1}{2}{3}", description, "(ID: ", BuildingId, ")");
            this.Description = Constant.Description + description;
            base.Create();
            
            // Linking happens after base.Create so the record exists before it is attached to the
            // site tree.
            AssociateLinkNode(((AccessBOCollection)this.Parent).Link, TreeType.SiteTree, false);
        }

		public override void Read()
		{
			base.Read();
			using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// Replaces the list with database rows; no rows gives an empty list.
				BuildingMembers = context.BuildingMembers.Where(bm => bm.Building_Id == this.BuildingId).ToList();
			}
		}

        public override void Update()
        {
            base.Update();
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // A missing Buildings row is inserted with CurrentMode 1, so Update also works as
                // a create.
                var building = db.Buildings.SingleOrDefault(b => b.Building_Id == this.BuildingId);
                if(building == null)
                {
                    db.Buildings.InsertOnSubmit(new Premisys.Building() { Building_Id = this.BuildingId, CurrentMode = 1 });
                }
                var toRead = (from bm in db.BuildingMembers
                              where bm.Building_Id == this.BuildingId
                              select bm).ToList();

                // Except depends on BuildingMember equality; with reference equality, objects not
                // loaded by this context count as new and every stored row counts as removed.
                var toAdd = this.BuildingMembers.Except(toRead);
                var toDelete = toRead.Except(this.BuildingMembers);

                db.BuildingMembers.InsertAllOnSubmit(toAdd);
                db.BuildingMembers.DeleteAllOnSubmit(toDelete);

                // Inserts and deletes are committed together in one SubmitChanges.
                db.SubmitChanges();
            }
        }
        
        /// Deletes all the members belonging to the building
        /// and the building icon from the map
        public override void Delete()
        {
            base.Delete();
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The controller action cleanup runs only when the building row exists.
                var building = db.Buildings.SingleOrDefault(b => b.Building_Id == this.BuildingId);
                if (building != null)
                {
                    db.Buildings.DeleteOnSubmit(building);
                    db.ID_DeletePointFromSCPAction(building.Building_Id, (short)SystemLogEntry.Sources.Building);
                }

                var members = from bm in db.BuildingMembers
                              where bm.Building_Id == this.BuildingId
                              select bm;
                // Members are removed even when no building row was found.
                db.BuildingMembers.DeleteAllOnSubmit(members);

                db.SubmitChanges();
            }
        }
    }
}
