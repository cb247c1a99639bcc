using System.Collections.Generic;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.OtherDialogs
{
	/// <summary>
	/// The related items of the objects to delete: the alarm acknowledgement triggers and global
	/// triggers whose source is a site, channel or controller being deleted, or what it holds.
	/// Each becomes a row whose Tag is deleted with the object when Delete is pressed.
	/// </summary>
	public partial class ComponentDeletionForm
	{
		/// <summary>
		/// Empty here: this form holds no object of its own; the single and collection deletion
		/// forms override it with the objects they were given.
		/// </summary>
		protected virtual void LoadRelatedItems()
		{
		}

		protected void LoadRelatedItems(AccessBO bo)
		{
			var alarmAckTriggers = new Dictionary<int, AlarmAckTrigger>();
			var globalTriggers = new Dictionary<int, Objects.Global.Trigger>();
			using (var context = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				if (bo is Site site)
				{
					ListAllAlarmAckTriggersForDeletingSite(context, site, alarmAckTriggers);
					ListAllGlobalTriggersForDeletingSite(context, site, globalTriggers);
				}
				else if (bo is Channel channel)
				{
					ListAllAlarmAckTriggersForDeletingChannel(context, channel, alarmAckTriggers);
					ListAllGlobalTriggersForDeletingChannel(context, channel, globalTriggers);
				}
				else if (bo is SCP controller)
				{
					ListAllAlarmAckTriggersForDeletingController(context, controller, controller, alarmAckTriggers);
					ListAllGlobalTriggersForDeletingController(context, controller, controller, globalTriggers);
				}
			}
			foreach (AccessBO related in alarmAckTriggers.Values)
				AddRelatedItem(bo, related);
			foreach (AccessBO related in globalTriggers.Values)
				AddRelatedItem(bo, related);
		}

		private void AddRelatedItem(AccessBO deleted, AccessBO related)
		{
			int index = _dataGridViewRelatedItems.Rows.Add(deleted.Name, related.GetType().Name, related.Name, related.Description);
			_dataGridViewRelatedItems.Rows[index].Tag = related;
		}
	}
}
