using System;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Resident Door object. Extends EngageLock.
    /// </summary>
    public class ResidentDoor : EngageLock
    {
        /// <summary>
        /// Gets or sets the door id
        /// </summary>
        public int DoorId { get; set; }

        /// <summary>
        /// Initializes the ResidentDoor object
        /// </summary>
        /// <param name="id"></param>
        public ResidentDoor(int id) : base(id)
        {
            // The namespace id is set after the base constructor runs, so it replaces whatever
            // value EngageLock assigns and marks this lock as a resident door.
            NameSpaceID = 203;
        }

        /// <summary>
        /// Initializes the ResidentDoor object
        /// </summary>
        /// <param name="id"></param>
        /// <param name="parent"></param>
        public ResidentDoor(int id, object parent) : base(id, parent)
        {
            NameSpaceID = 203;
        }

        /// <summary>
        /// Initializes the ResidentDoor object
        /// </summary>
        /// <param name="linkNode"></param>
        public ResidentDoor(LinkNode linkNode) : base(linkNode)
        {
            NameSpaceID = 203;
        }

        /// <summary>
        /// Provides basic reading.  Gets Node ID from database by calling the base class read.
        /// Gets Door ID from the database by quering the AccessControlReader table.
        /// </summary>
        public override void Read()
        {
            // The base read runs first because Node_ID, which is used in the reader lookup below,
            // is taken from that read.
            try
            {
                base.Read();
                using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // SingleOrDefault throws if two reader rows share this ACR_ID, and that error
                    // goes to the general handler below as a read failure.
                    var acr = dc.AccessControlReaders.SingleOrDefault(s => s.ACR_ID ==  Node_ID);

                    // A node with no reader row gets a door id of -1 instead of failing, so
                    // callers have to treat -1 as "no door linked".
                    DoorId = acr?.DoorId ?? -1;
                }
            }
            catch (ReadDataException readDataException)
            {
                // The handler decides whether to rethrow. When it returns false, the failure is
                // swallowed and the object keeps any fields it had already read.
                if (AppContext.One.ExHandler.Handle(readDataException))
                {
                    throw;
                }
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                var readDataException = new ReadDataException(
                    exception, Constant.ExceptionFailAccessBoRead, GetType().Name);
                if (AppContext.One.ExHandler.Handle(readDataException))
                {
                    throw readDataException;
                }
            }
        }

        /// <summary>
        /// Updates the database record for the object.  Updates ResidentDoorId in the AccessControlReader table.
        /// Updates base object fields by calling the EngageLock update (which will call the lock and lockNde updates.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Single requires the reader row to exist already. A door that was never saved
                    // with a reader row fails here, before the base update runs.
                    var acr = dc.AccessControlReaders.Single(s => s.ACR_ID == Node_ID);

                    acr.DoorId = DoorId;

                    dc.SubmitChanges();
                }

                // The reader row is committed in its own context before the base update. If the
                // base update fails, the new DoorId stays saved.
                base.Update();
            }
            catch (UpdateDataException updateDataException)
            {
                if (AppContext.One.ExHandler.Handle(updateDataException))
                {
                    throw;
                }
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                var updateDataException = new UpdateDataException(
                    exception, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(updateDataException))
                {
                    throw updateDataException;
                }
            }
        }

        /// <summary>
        /// Deletes the database records of all the objects.
        /// Any credential commands related to the door are also removed from the database.
        /// </summary>
        public override void Delete()
        {
            // This catch block does not call WriteToTrace, unlike Read and Update, so delete
            // failures are only reported through the handler.
            try
            {
                using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Remove any credential commands related to the door that is being deleted.
                    var commands = from x in dc.CredentialCommands
                                   where x.AssignmentType == 1
                                         && x.AssignmentId == DoorId
                                   select x;
                    // Only commands with AssignmentType 1 and this DoorId are removed. If DoorId
                    // is -1, the query matches commands assigned to -1.
                    dc.CredentialCommands.DeleteAllOnSubmit(commands);

                    dc.SubmitChanges();
                }

                // Credential commands are committed before the base records are deleted, so a
                // failed base delete still leaves those commands removed.
                base.Delete();
            }
            catch (Exception exception)
            {
                var deleteDataException = new DeleteDataException(
                    exception, Constant.ExceptionFailAccessBoDelete, GetType().Name);

                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw deleteDataException;
                }
            }
        }
    }
}
