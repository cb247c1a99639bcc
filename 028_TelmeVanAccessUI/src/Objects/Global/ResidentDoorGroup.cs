/*
 * Adds a per-group row in ResidentDoorGroups, keyed by Node_ID, to a global group. Each create,
 * read, update and delete override first runs the base class step, then opens its own data context
 * on the system connection string to work on that row. Create inserts the row with only its id
 * set. Read copies the schedule id and the no-tour id. Update writes back only the schedule id.
 * Delete also removes credential commands assigned to the group. Members are resident doors, found
 * through the namespace whose UI_ID is the ResidentDoor type name.
 */
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects.Global
{
    public class ResidentDoorGroup : GlobalGroup
    {
        public short ResidentScheduleId { get; set; }
        /// <summary>
        /// Set only by Read from the stored row; Update never writes it back.
        /// </summary>
        public short ResidentDoorGroupNoTourId { get; private set; }

        public ResidentDoorGroup(LinkNode linkNode) : base(linkNode) { }
        public ResidentDoorGroup(int databaseId, object parent) : base(databaseId, parent) { }

        public override void Create()
        {
            base.Create();
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Only the key is set here, so the other columns take their entity defaults until
                // Update runs.
                var record = new Premisys.ResidentDoorGroup()
                {
                    ResidentDoorGroupId = Node_ID,
                };

                db.ResidentDoorGroups.InsertOnSubmit(record);
                db.SubmitChanges();
            }
        }

        public override void Read()
        {
            base.Read();
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var residentDoorGroup = GetResidentDoorGroup(db);
                // With no stored row, both properties keep their current values, which are 0 on a
                // fresh instance.
                if (residentDoorGroup != null)
                {
                    this.ResidentScheduleId = residentDoorGroup.ResidentScheduleId;
                    this.ResidentDoorGroupNoTourId = residentDoorGroup.ResidentDoorGroupNoTourId;
                }
            }
        }

        public override void Update()
        {
            base.Update();
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Expects the row made by Create; if FirstOrDefault finds none, the assignment
                // below throws a NullReferenceException.
                var record = GetResidentDoorGroup(db);
                record.ResidentScheduleId = this.ResidentScheduleId;
                db.SubmitChanges();
            }
        }

        public override void Delete()
        {

            base.Delete();
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var record = GetResidentDoorGroup(db);
                var doorGroup = db.ResidentDoorGroups.SingleOrDefault(y => y.ResidentDoorGroupId == this.Node_ID);

                if (doorGroup != null)
                {
                    // Commands are matched by the group's no-tour id, not its Node_ID, and by the
                    // ResidentDoorGroup log source cast to a byte.
                    var commands = from command in db.CredentialCommands
                                   where command.AssignmentType == (byte)SystemLogEntry.Sources.ResidentDoorGroup &&
                                   command.AssignmentId == doorGroup.ResidentDoorGroupNoTourId
                                   select command;

                    db.CredentialCommands.DeleteAllOnSubmit(commands);
                }

                db.ResidentDoorGroups.DeleteOnSubmit(record);
                // One SubmitChanges applies the command deletions and the row deletion together.
                db.SubmitChanges();
            }
        }

        private TelmeVan.Premisys.ResidentDoorGroup GetResidentDoorGroup(TelmeVan.Premisys.PremisysDataContext db)
        {
            return db.ResidentDoorGroups.FirstOrDefault(s => s.ResidentDoorGroupId == this.Node_ID);
        }

        public override int WerePointsDeleted()
        {
            // 3 is returned as is when AllPoints is empty. Each door's WasDataChanged result
            // overwrites it, and the loop stops at the first 2. With results 1, 2, 0 the method
            // returns 2; with 1, 0 it returns 0.
            int retVal = 3;
            foreach (short deviceId in AllPoints)
            {
                retVal = WasDataChanged(typeof(ResidentDoor).ToString(), deviceId);
                if (retVal == 2)
                    break;
            }
            return retVal;
        }

        /// <summary>
        /// A resident door group is edited in the global group dialog, its members being the
        /// resident doors.
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog gets the current flag, and only then is the flag set, so this call and
            // later ones differ only if it was false before.
            var dialog = new PropertiesDialogs.Global.ResidentDoorGroupProperties(this, isEditMode);
            isEditMode = true;
            return dialog;
        }

        protected override short GetPointNamespaceId(PremisysDataContext context)
        {
            // First() throws InvalidOperationException when no namespace row has the ResidentDoor
            // type name as its UI_ID.
            short namespaceId = (from namespaces in context.NameSpaces
                                 where namespaces.UI_ID ==
                                     typeof(ResidentDoor).ToString()
                                 select namespaces.NameSpace_ID).First();
            return namespaceId;
        }
    }
}
