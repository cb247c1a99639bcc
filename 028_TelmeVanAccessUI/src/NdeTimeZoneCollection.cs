/*
 * Holds every NDE time zone, each backed by a Nodes row in the NdeTimeZone namespace. AddChild
 * allocates an ID from NdeEventSchedule. DeleteDialog checks in order: the user's permission on
 * each schedule, then edit permission on any associated NDE locks with an extra OK/Cancel
 * confirmation, and only then the related-items deletion form or the base dialog. Every early exit
 * returns a Cancel result, or the user's non-OK answer, and deletes nothing.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using Constant = TelmeVan.Access.Common.Constant;

namespace TelmeVan.AccessUI
{
	using Resources = TelmeVan.AccessUI.Properties.Resources;
	public class NdeTimeZoneCollection : AccessBOCollection
	{
		public NdeTimeZoneCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			Read();
		}

		public NdeTimeZoneCollection() : base(0, null, "MaxShort")
		{
			ReadCreateIfAbsent();
		}

		public override int MenuMask
		{
			get
			{
				// The base is 0x06, and 0x01 is added only while Count is below MaxIndex.
				int menues = 0x06;
				if (Count < MaxIndex)
				{
					menues |= 0x01;
				}
				return menues;
			}
		}

		public NdeTimeZone this[int index]
		{
			get { return (NdeTimeZone)List[index]; }
			set { List[index] = value; }
		}

		public override object AddChild()
		{
			NdeTimeZone newItem = null;

			try
			{
				// -1 means no free Event_ID, so null is returned and nothing is added.
				var newId = FindNextDatabaseID("NdeEventSchedule", "Event_ID");
				if (newId != -1)
				{
					newItem = new NdeTimeZone(newId, this);
					Add(newItem);
				}
			}
			catch (IDDataException exception)
			{
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw;
				}
			}
			catch (Exception argEx)
			{
				argEx.WriteToTrace();
				var userEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, argEx);
				if (AppContext.One.ExHandler.Handle(userEx))
				{
					throw userEx;
				}
			}

			return newItem;
		}

		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			using (var dataContext = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// The query filters on namespace only, not on parent, so every time zone node in
				// the system is loaded.
				var nodes = (from s in dataContext.Nodes where (s.NameSpace_ID == NameSpaceIdEnum.NdeTimeZone) select s.Node_ID).ToList();
				foreach (var node in nodes)
				{
					Add(new NdeTimeZone(node, this));
				}
			}
		}

		public override DeleteDialogResult DeleteDialog()
		{
			var result = new DeleteDialogResult();

			try
			{
				// The form is created before the checks, so the using block disposes of it on each
				// early return too.
				using (ComponentCollectionDeletionForm form = new ComponentCollectionDeletionForm(this))
				{
					// The delete is cancelled when the user lacks View or
					// Add permission on some schedule.
					if (this.Cast<NdeTimeZone>().Any(
						s => (!GroupSecurity.UserHasObjectPermission(s.Node_ID, typeof(NdeTimeZone).ToString(),
								AccessPermissionType.View)) ||
							(!GroupSecurity.UserHasObjectPermission(s.Node_ID, typeof(NdeTimeZone).ToString(),
								AccessPermissionType.Add))))
					{
						MessageBox.Show(
							Resources.NdeTimeZoneCollection_DeleteDialog_You_do_not_have_permission_to_delete_one_or_more_Time_Zones, Resources.Delete, MessageBoxButtons.OK,
							MessageBoxIcon.Warning);
						result.Result = DialogResult.Cancel;
						return result;
					}

					// With no associated locks returned, the lock permission check and the extra
					// confirmation are both skipped.
					var ndeLocks = EngageLock.GetAssociatedNdeLockIds(180, -1);
					if (ndeLocks.Any())
					{
						var hasPermission = EngageLock.HasAddEditPermissionForSpecifiedNdeLocks(ndeLocks);
						if (!hasPermission)
						{
							MessageBox.Show(
								Resources.NdeTimeZoneCollection_DeleteDialog_One_or_more_Time_Zones_is_currently_associated_with_one_or_more_NDE_Locks_you_do_not_have_permission_to_edit, Resources.Delete,
								MessageBoxButtons.OK, MessageBoxIcon.Warning);
							result.Result = DialogResult.Cancel;
							return result;
						}
						result.Result =
							MessageBox.Show(
								Resources.NdeTimeZoneCollection_DeleteDialog_, Resources.Delete, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
						// Cancel or any other non-OK answer stops here, before the deletion form
						// is shown.
						if (result.Result != DialogResult.OK)
						{
							return result;
						}
					}

					// This has the same ending as the lock collection: children are deleted only
					// on OK from the form.
					if (form.RelatedItemsView.Rows.Count > 0)
					{
						form.ShowDialog();
						result = form.DeleteDialogResult;
						if (result.Result == DialogResult.OK)
						{
							DeleteChildren();
						}
					}
					else
					{
						result = base.DeleteDialog();
					}
				}
			}
			catch (IDDataException exception)
			{
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw;
				}
			}
			catch (Exception argEx)
			{
				// Failures other than IDDataException are wrapped in DeleteDataException with this
				// type's name.
				var userEx = new DeleteDataException(argEx, Constant.ExceptionFailAccessBoDelete, GetType().Name);
				if (AppContext.One.ExHandler.Handle(userEx))
				{
					throw userEx;
				}
			}

			return result;
		}
	}
}
