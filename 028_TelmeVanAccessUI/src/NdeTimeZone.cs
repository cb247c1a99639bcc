/*
 * Represents an NDE time zone, a weekly schedule with start and end times, as an access business
 * object. The node itself lives in the AccessBO base, and the schedule lives in an
 * NdeEventSchedules row keyed by the same Node_ID. Create, Read and Update keep that row in step
 * with the base node. Delete also removes access-group assignments and lock association rows.
 * Create marks the next properties dialog as a new entry rather than an edit. All data methods
 * pass failures to the application handler, which decides whether they are rethrown. The delete
 * dialog first checks the NDE locks that use the zone, for edit permission and for user
 * confirmation.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;


namespace TelmeVan.AccessUI
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    public class NdeTimeZone : AccessBO
    {
        /// <summary>
        /// Cleared by Create so that the next GetPropertiesDialog opens in non-edit mode;
        /// GetPropertiesDialog then sets it back to true.
        /// </summary>
        private bool _isEditMode = true;

        /// <summary>
        /// Reads an existing time zone without a parent; unlike the id/parent constructor, it never
        /// creates a missing node.
        /// </summary>
        public NdeTimeZone(int id) : base(id, null)
        {
            Read();
        }

        public NdeTimeZone(int id, object parent) : base(id, parent)
        {
            ReadCreateIfAbsent();
        }

        public NdeTimeZone(LinkNode linkNode) : base(linkNode)
        {
            Read();
        }

        public override int MenuMask
        {
            get { return (int)AccessMenuMask.PropDeleteSeparator; }
        }

        public short WeekdayFlags { get; set; }

        public DateTime StartDateTime { get; set; }

        public DateTime EndDateTime { get; set; }

        public int StartHour
        {
            get { return StartDateTime.Hour; }
        }

        public int StartMinute
        {
            get { return StartDateTime.Minute; }
        }

        /// <summary>
        /// Gives the duration in minutes from the start to the end time of day, ignoring the stored
        /// dates. Both times are placed on a fixed reference day. The end is moved to the next day
        /// unless it is strictly later than the start, comparing hour, then minute, then second.
        /// For example, 08:00 to 17:30 gives 570, 22:00 to 06:00 gives 480, and equal times give
        /// 1440.
        /// </summary>
        public int Length
        {
            get
            {
                var initialDate = new DateTime(2015, 1, 1, StartDateTime.Hour, StartDateTime.Minute, StartDateTime.Second);

                var day = 2;
                if (StartDateTime.Hour < EndDateTime.Hour ||
                    (StartDateTime.Hour == EndDateTime.Hour && StartDateTime.Minute < EndDateTime.Minute) ||
                    (StartDateTime.Hour == EndDateTime.Hour && StartDateTime.Minute == EndDateTime.Minute && StartDateTime.Second < EndDateTime.Second))
                {
                    day = 1;
                }
                var finalDate = new DateTime(2015, 1, day, EndDateTime.Hour, EndDateTime.Minute, EndDateTime.Second);

                // Ceiling rounds partial minutes up, so 08:00:00 to 08:00:30 reports 1.
                // Milliseconds never reach this point because they are not copied into the two
                // dates.
                var minutes = Math.Ceiling(finalDate.Subtract(initialDate).TotalMinutes);
                return (int)minutes;
            }
        }

        /// <summary>
        /// The base node and its link to the parent collection are created before the schedule row
        /// that shares its Node_ID. If an earlier step throws, no schedule row is inserted. Parent
        /// must be an AccessBOCollection.
        /// </summary>
        public override void Create()
        {
            try
            {
                _isEditMode = false;
                // The name has the form ChildName + "(ID: " + Node_ID + ")", for example "Time
                // Zone(ID: 7)" for ChildName "Time Zone" and Node_ID 7.
                Name = string.Format("{0}{1}{2}{3}", ((AccessBOCollection)Parent).ChildName, "(ID: ", Node_ID, ")");
                Description = string.Format("{0}{1}", Constant.Description, Name);

                base.Create();

                // Unlike NdeSite.Create, this passes false as the final flag.
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Child, false);

                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    context.NdeEventSchedules.InsertOnSubmit(new NdeEventSchedule() { Event_ID = Node_ID, NameSpace_ID = (short)AccessNameSpaces.NdeTimeZone });
                    context.SubmitChanges();
                }
            }
            catch (CreateDataException createDataEx)
            {
                if (AppContext.One.ExHandler.Handle(createDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var createDataException = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(createDataException))
                {
                    throw createDataException;
                }
            }
        }

        public sealed override void Read()
        {
            try
            {
                // The base node is read first; the schedule fields are filled in afterwards and
                // only when a matching row exists.
                base.Read();

                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var linqTimeZone = context.NdeEventSchedules.FirstOrDefault(s => s.Event_ID == Node_ID);
                    if (linqTimeZone != null)
                    {
                        // Null columns become 0 flags and DateTime.MinValue. If there is no row at
                        // all, the properties keep their current values.
                        WeekdayFlags = linqTimeZone.DaysOfTheWeek ?? 0;
                        StartDateTime = linqTimeZone.StartEvent ?? DateTime.MinValue;
                        EndDateTime = linqTimeZone.EndEvent ?? DateTime.MinValue;
                    }
                }
            }
            catch (ReadDataException readDataEx)
            {
                if (AppContext.One.ExHandler.Handle(readDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var readDataException = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(readDataException))
                {
                    throw readDataException;
                }
            }
        }

        /// <summary>
        /// The schedule row is updated before base.Update. If the row is missing, nothing is
        /// inserted, and only the base node is updated.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var ndeEventSchedule = context.NdeEventSchedules.FirstOrDefault(s => s.Event_ID == Node_ID);

                    if (ndeEventSchedule != null)
                    {
                        ndeEventSchedule.DaysOfTheWeek = WeekdayFlags;
                        ndeEventSchedule.StartEvent = StartDateTime;
                        ndeEventSchedule.EndEvent = EndDateTime;
                        context.SubmitChanges();
                    }
                }

                base.Update();
            }
            catch (UpdateDataException updateDataEx)
            {
                if (AppContext.One.ExHandler.Handle(updateDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var updateDataException = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(updateDataException))
                {
                    throw updateDataException;
                }
            }
        }

        /// <summary>
        /// Order matters: schedule rows and access-group assignments go in one submit, then lock
        /// association rows through direct SQL, then the base node.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    context.NdeEventSchedules.DeleteAllOnSubmit(context.NdeEventSchedules.Where(s => s.Event_ID == Node_ID));
                    context.NdeAccessGroupAssignments.DeleteAllOnSubmit(context.NdeAccessGroupAssignments.Where(s => s.NdeTimeZone_ID == Node_ID));
                    context.SubmitChanges();
                }

                DeleteNdeAutoUnlockTimeZoneLockLinks();
                base.Delete();
            }
            catch (DeleteDataException deleteDataEx)
            {
                if (AppContext.One.ExHandler.Handle(deleteDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var deleteDataException = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw deleteDataException;
                }
            }
        }

        /// <summary>
        /// Removes every NdeEventScheduleLockAssociations row that ties this time zone to a lock,
        /// filtering on both the event id and the NdeTimeZone namespace. Parameters are used rather
        /// than text concatenation. A failure is traced and rethrown only if the handler asks for
        /// it, so Delete can carry on after a swallowed failure here.
        /// </summary>
        private void DeleteNdeAutoUnlockTimeZoneLockLinks()
        {
            try
            {
                using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    connection.Open();

                    var cmdText = @"delete from NdeEventScheduleLockAssociations
                                                    where Event_ID = @autoUnlockNodeId and 
                                                          Event_NameSpace_ID = @eventNameSpaceId";

                    using (var cmd = new SqlCommand(cmdText, connection))
                    {
                        cmd.Parameters.AddWithValue("@autoUnlockNodeId", Node_ID);
                        cmd.Parameters.AddWithValue("@eventNameSpaceId", (short)AccessNameSpaces.NdeTimeZone);

                        cmd.ExecuteNonQuery();
                    }

                    connection.Close();
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var readDataException = new ReadDataException(ex, "Failed to delete NDE Auto Unlock links");

                if (AppContext.One.ExHandler.Handle(readDataException))
                {
                    throw readDataException;
                }
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            // Captures the current mode before resetting it, so only the first dialog after Create
            // opens in non-edit mode.
            var timeZoneProperties = new NdeTimeZoneProperties(this, _isEditMode);
            _isEditMode = true;
            return timeZoneProperties;
        }

        /// <summary>
        /// The checks run in a fixed order. First, if the user lacks add/edit permission on any NDE
        /// lock linked to this zone, a warning is shown and Cancel is returned. Next, if any locks
        /// are linked, their names are listed and the user must press OK to continue. Last, the
        /// related-items form or the base dialog decides whether to delete. The deletion form is
        /// constructed before these checks and disposed on every return.
        /// </summary>
        public override DeleteDialogResult DeleteDialog()
        {
            var deleteDialogResult = new DeleteDialogResult();

            try
            {
                using (var form = new ComponentSingleDeletionForm(this))
                {
                    var linkedNdeLocks = EngageLock.GetAssociatedNdeLockIds((int)AccessNameSpaces.NdeTimeZone, Node_ID);
                    var hasAddEditPermission = EngageLock.HasAddEditPermissionForSpecifiedNdeLocks(linkedNdeLocks);

                    if (!hasAddEditPermission)
                    {
                        MessageBox.Show(Resources.This_Time_Zone_is_currently_associated_with_one_or_more_NDE_Locks_you_do_not_have_permission_to_edit,
                                        Resources.Delete, MessageBoxButtons.OK, MessageBoxIcon.Warning);

                        deleteDialogResult.Result = DialogResult.Cancel;
                        return deleteDialogResult;
                    }

                    // Item1 of each linked entry is taken as the lock id passed to the name
                    // formatter.
                    var ndeLockIds = linkedNdeLocks.Select(s => s.Item1).ToList();
                    if (ndeLockIds.Any())
                    {
                        deleteDialogResult.Result = MessageBox.Show(Resources.This_Time_Zone_is_currently_being_used_by_the_following_NDE_Locks__
                                                                        + EngageLock.GetTruncatedMultiLineNdeLockNameString(ndeLockIds)
                                                                        + Resources.Are_you_sure_you_want_to_continue_,
                                                                        Resources.Delete, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);

                        // Cancel, or any result other than OK, stops here with that result, and
                        // nothing is deleted.
                        if (deleteDialogResult.Result != DialogResult.OK)
                        {
                            return deleteDialogResult;
                        }
                    }

                    if (form.RelatedItemsView.Rows.Count > 0)
                    {
                        form.ShowDialog();
                        deleteDialogResult = form.DeleteDialogResult;
                        if (deleteDialogResult.Result == DialogResult.OK)
                        {
                            Delete();
                        }
                    }
                    else
                    {
                        deleteDialogResult = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException idDBEx)
            {
                if (AppContext.One.ExHandler.Handle(idDBEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Any unexpected error, including one from the message boxes or the form, is
                // wrapped as a delete failure. If the handler swallows it, the result built so far
                // is returned.
                var deleteDataException = new DeleteDataException("Failed to delete the database records.", ex);
                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw deleteDataException;
                }
            }
            return deleteDialogResult;
        }

        /// <summary>
        /// Builds one NdeTimeZone per node in the NdeTimeZone namespace through the id/parent
        /// constructor with a null parent. Each instance therefore loads its schedule as part of
        /// construction.
        /// </summary>
        public static System.Collections.Generic.List<NdeTimeZone> GetAllNdeTimeZones()
        {
            var allZones = new System.Collections.Generic.List<NdeTimeZone>();

            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var systemZones = context.Nodes.Where(s => s.NameSpace_ID == (int)AccessNameSpaces.NdeTimeZone).ToList();

                allZones.AddRange(systemZones.Select(s => new NdeTimeZone((int)s.Node_ID, null)));
            }

            return allZones;
        }
    }
}
