using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Nde;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.AccessUI.Properties;

namespace TelmeVan.AccessUI
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    /// <summary>
    /// NDE Holiday
    /// </summary>
    public class NdeHoliday : AccessBO
    {
        #region Properties
        public DateTime StartDateTime { get; set; }

        public DateTime EndDateTime { get; set; }

        public HolidayAction LockAction { get; set; }

        private bool _isEditMode = true;

        /// <summary>
        /// Namespace id shared by the node table, the schedule rows and the lock associations for
        /// holidays; all three must use the same value.
        /// </summary>
        private const short NdeHolidayNameSpaceId = 178;

        public string FormattedStartDateTime
        {
            get
            {
                // Parts are concatenated without zero padding or separators, so 2024-1-5 9:07:03
                // gives "20241597" + "3"; different dates can produce the same string and the
                // result does not sort chronologically.
                return StartDateTime.Year.ToString() + StartDateTime.Month.ToString() + StartDateTime.Day.ToString() + StartDateTime.Hour.ToString() + StartDateTime.Minute.ToString() + StartDateTime.Second.ToString(); ;
            }
        }

        public string FormattedEndtDateTime
        {
            get
            {
                // Same unpadded concatenation as FormattedStartDateTime, so equal strings do not
                // guarantee equal EndDateTime values.
                return EndDateTime.Year.ToString() + EndDateTime.Month.ToString() + EndDateTime.Day.ToString() + EndDateTime.Hour.ToString() + EndDateTime.Minute.ToString() + EndDateTime.Second.ToString(); ;
            }
        }
        #endregion

        #region Constructors

        /// <summary>
        /// This constructor will make a 'stand-alone' instance of an NdeHoliday.
        /// </summary>
        /// <param name="id">NDE Holiday ID</param>
        /// <remarks>This NdeHoliday instance is not aware of any parent object it has.</remarks>
        /// <exception cref="ReadDataException">Thrown if it fails to read, and exception handler to rethrow</exception>
        public NdeHoliday(int id)
            : base(id, null)
        {
            Read();
        }

        /// <summary>
        /// This constructor will make an instance of an NdeHoliday along
        /// with it's associated parent instance.
        /// </summary>
        /// <param name="id">NDE Holiday ID</param>
        /// <param name="parent">Object container</param>
        /// <remarks>This NdeHoliday instance is aware of the ID of the parent object, but not the actual object itself.</remarks>
        /// <exception cref="ReadDataException">Thrown if it fails to read, but handled by ExHandler</exception>
        public NdeHoliday(int id, object parent)
            : base(id, parent)
        {
            ReadCreateIfAbsent();
        }

        /// <summary>
        /// This constructor creates a NdeHoliday from a LinkNode based on our Node_ID.
        /// </summary>
        /// <param name="linkNode">LinkNode instance</param>
        /// <exception cref="ReadDataException">Thrown if it fails to read, but handled by ExHandler</exception>
        public NdeHoliday(LinkNode linkNode)
            : base(linkNode)
        {
            Read();
        }
        #endregion

        #region Public Overridden Methods
        public override int MenuMask
        {
            get { return (MenuItemEnable.Context | MenuItemEnable.Properties); }
        }

        /// <summary>
        /// Implements the abstract Create method in AccessBO.
        /// </summary>
        /// <exception cref="CreateDataException">Thrown if create fails on exception, but has been handled</exception>
        public override void Create()
        {
            try
            {
                //this means that the NDE Holiday will start initially with the default 1 second time span in the Nde Event Schedule wizard.
                _isEditMode = false;

                // Parent must be an AccessBOCollection here; any other parent type throws
                // InvalidCastException, which is wrapped as a CreateDataException below.
                Name = string.Format("{0}{1}{2}{3}", ((AccessBOCollection) Parent).ChildName, "(ID: ", Node_ID, ")");
                Description = string.Format("{0}{1}", Constant.Description, Name);
                base.Create();

                // The link node has to exist before the schedule row is written; if the insert
                // below fails, the node and link remain without a schedule row.
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Passage, false);

                using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The schedule row is keyed by the same Node_ID and namespace as the node, so
                    // Read, Update and Delete find it by Event_ID. It is written only after
                    // base.Create has assigned Node_ID.
                    ctx.NdeEventSchedules.InsertOnSubmit(new NdeEventSchedule()
                    {
                        Event_ID = Node_ID,
                        NameSpace_ID = NdeHolidayNameSpaceId
                    });
                    ctx.SubmitChanges();
                }
            }
            catch (CreateDataException ex)
            {
                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    // Rethrow if need be
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                CreateDataException newEx = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);

                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(newEx))
                {
                    // Rethrow if need be
                    throw newEx;
                }
            }
        }

        /// <summary>
        /// Reads all the information pertaining to this NdeHoliday from the database.
        /// </summary>
        /// <exception cref="ReadDataException">Thrown if it fails to read, but handled by ExHandler</exception>
        public sealed override void Read()
        {
            try
            {
                //the base Read method inherited from AccessBO defines Name, Description and the LinkNode for the Node_ID and will suffice to define this as a tree node.
                //we just need the rest of the NdeHoliday data.
                base.Read();

                using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var nde = ctx.NdeEventSchedules.FirstOrDefault(s => s.Event_ID == this.Node_ID);
                    // With no schedule row, the dates and action keep their current values, which
                    // for a new instance are DateTime.MinValue and the enum's zero value.
                    if(nde != null)
                    {
                        // A missing start or end in the database becomes DateTime.MinValue rather
                        // than null, so callers must treat MinValue as "not set".
                        StartDateTime = nde.StartEvent == null ? DateTime.MinValue : nde.StartEvent.GetValueOrDefault();
                        EndDateTime = nde.EndEvent == null ? DateTime.MinValue : nde.EndEvent.GetValueOrDefault();
                        // A null action defaults to Disable. The stored value is cast without a
                        // range check, so an unknown number gives an undefined HolidayAction
                        // value.
                        LockAction = (HolidayAction)nde.ActionId.GetValueOrDefault((int)HolidayAction.Disable);
                    }
                }
            }
            catch (ReadDataException ex)
            {
                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    // Rethrow if need be
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                ReadDataException newEx = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);

                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(newEx))
                {
                    // Rethrow if need be
                    throw newEx;
                }
            }
        }

        /// <summary>
        /// Updates the database with changes to this instance of an NdeHoliday.
        /// </summary>
        /// <exception cref="UpdateDataException">Thrown if fails to update, but handled by ExHandler</exception>
        public override void Update()
        {
            try
            {
                using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Only the first matching row is updated. If no schedule row exists, nothing
                    // is written here and none is created, but the node table is still updated by
                    // base.Update.
                    var nde = ctx.NdeEventSchedules.FirstOrDefault(s => s.Event_ID == this.Node_ID);
                    if(nde != null)
                    {
                        nde.StartEvent = StartDateTime;
                        nde.EndEvent = EndDateTime;
                        // ActionId is stored as a short, so HolidayAction values must fit in a
                        // short.
                        nde.ActionId = (short)LockAction;
                        ctx.SubmitChanges();
                    }
                }

                //here by calling the parent's update, it will update the Node table, as the parent operation is a member of the same object.
                base.Update();
            }
            catch (UpdateDataException ex)
            {
                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    // Rethrow if need be
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                UpdateDataException newEx = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);

                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(newEx))
                {
                    // Rethrow if need be
                    throw newEx;
                }
            }
        }

        /// <summary>
        /// Deletes this instance of NdeHoliday from the database, does not delete the instance itself.
        /// </summary>
        /// <exception cref="DeleteDataException">Thrown if fails to delete, but handled by ExHandler</exception>
        public override void Delete()
        {
            try
            {
                using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The schedule rows are removed first, then the lock links, then the node. A
                    // failure at any step leaves the earlier deletions committed because there is
                    // no shared transaction.
                    ctx.NdeEventSchedules.DeleteAllOnSubmit(ctx.NdeEventSchedules.Where(s => s.Event_ID == this.Node_ID));
                    ctx.SubmitChanges();
                }
                // Lock association rows are keyed by event id plus namespace, so the holiday
                // namespace id must match the one used when the associations were created.
                DeleteNdeHolidayLockLinks();

                //call the parent's delete to delete from the node table as well
                base.Delete();
            }
            catch (DeleteDataException ex)
            {
                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    // Rethrow if need be
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                DeleteDataException newEx = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);

                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(newEx))
                {
                    // Rethrow if need be
                    throw newEx;
                }
            }
        }

        /// <summary>
        /// Gets the NdeHoliday properties dialog window.
        /// </summary>
        /// <returns>The NdeHoliday properties dialog</returns>
        public override PropertiesBase GetPropertiesDialog()
        {
            // _isEditMode is false only right after Create, so the first dialog for a new holiday
            // starts with the default schedule rather than treating stored values as edits.
            NdeHolidayProperties properties = new NdeHolidayProperties(this, _isEditMode);
            // The non-edit flag set by Create applies to the first properties dialog only; every
            // later dialog opens in edit mode.
            _isEditMode = true;
            return properties;
        }

        /// <summary>
        /// Gets the NdeHoliday delete dialog window.
        /// </summary>
        /// <returns>The NdeHoliday delete dialog</returns>
        public override DeleteDialogResult DeleteDialog()
        {
            DeleteDialogResult result = new DeleteDialogResult();

            try
            {
                using (ComponentSingleDeletionForm deletionForm = new ComponentSingleDeletionForm(this))
                {
                    // Each tuple's Item1 is used below as the lock id for the name list.
                    List<Tuple<short, short>> associatedNdeLocks = EngageLock.GetAssociatedNdeLockIds(NdeHolidayNameSpaceId, Node_ID);
                    // The permission check runs before any prompt, so a user who cannot edit even
                    // one linked lock cannot delete the holiday at all.
                    bool hasEditPermission = EngageLock.HasAddEditPermissionForSpecifiedNdeLocks(associatedNdeLocks);

                    if (!hasEditPermission)
                    {
                        MessageBox.Show(Resources.This_Holiday_is_currently_associated_with_one_or_more_NDE_Locks_you_do_not_have_permission_to_edit, Resources.Delete, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        result.Result = DialogResult.Cancel;
                        return result;
                    }

                    // Confirming here only acknowledges the lock links; the related-items dialog
                    // or the base dialog still decides whether the delete goes ahead.
                    if (associatedNdeLocks.Any())
                    {
                        result.Result = MessageBox.Show(string.Format(Resources.This_Holiday_is_currently_being_used_by_the_following_NDE_Locks, EngageLock.GetTruncatedMultiLineNdeLockNameString(associatedNdeLocks.Select(s => s.Item1).ToList())), Resources.Delete, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
                        if (result.Result != DialogResult.OK)
                        {
                            return result;
                        }
                    }

                    // The related items grid is filled by ComponentSingleDeletionForm's
                    // constructor, so it is checked before the form is shown.
                    if (deletionForm.RelatedItemsView.Rows.Count > 0)
                    {
                        deletionForm.ShowDialog();
                        result = deletionForm.DeleteDialogResult;
                        if (result.Result == DialogResult.OK)
                        {
                            // lets attempt to delete so we can see if there are errors related to one-to-many relationships.
                            Delete();
                        }
                    }
                    else
                    {
                        result = base.DeleteDialog();
                    }

                }
            }
            catch (IDDataException ex)
            {
                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    // Rethrow if need be
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Every other failure, including a CreateDataException or UpdateDataException, is
                // reported as a delete failure with a fixed message.
                DeleteDataException newEx = new DeleteDataException("Failed to delete the database records.", ex);

                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(newEx))
                {
                    // Rethrow if is configured as fail
                    throw newEx;
                }
            }
            // If the exception handler swallows an error, the result keeps whatever value it had
            // at that point, which may be the default.
            return result;
        }
        #endregion

        #region Private Methods
        private void DeleteNdeHolidayLockLinks()
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    connection.Open();

                    using (SqlCommand command = new SqlCommand(@"delete from NdeEventScheduleLockAssociations
                                                    where Event_ID = @holidayNodeId and 
                                                          Event_NameSpace_ID = @eventNameSpaceId", connection))
                    {
                        command.Parameters.AddWithValue("@holidayNodeId", this.Node_ID);
                        command.Parameters.AddWithValue("@eventNameSpaceId", NdeHolidayNameSpaceId);
                        command.ExecuteNonQuery();
                    }

                    connection.Close();
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // This failure is reported as a ReadDataException even though the operation is a
                // delete, so the DeleteDataException handler in Delete does not catch it directly.
                ReadDataException newEx = new ReadDataException(ex, "Failed to delete NDE Holiday links");

                // Call overall exception handler
                if (AppContext.One.ExHandler.Handle(newEx))
                {
                    // Rethrow if need be
                    throw newEx;
                }
            }
        }
        #endregion Private Methods

        #region Public Methods
        public static List<NdeHoliday> GetAllNdeHolidays()
        {
            List<NdeHoliday> results = new List<NdeHoliday>();
            using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Holidays are found by node namespace alone; a node without a schedule row still
                // appears, with MinValue dates.
                var dbHolidays = ctx.Nodes.Where(s => s.NameSpace_ID == NdeHolidayNameSpaceId).ToList();
                // Each holiday uses the parent constructor, which runs ReadCreateIfAbsent with a
                // null parent, so every node costs separate database round trips.
                results.AddRange(dbHolidays.Select(s => new NdeHoliday((int)s.Node_ID, null)));
            }
            return results;
        }

        #endregion Public Methods
    }
}
