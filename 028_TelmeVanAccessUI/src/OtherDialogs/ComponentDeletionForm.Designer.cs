using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.OtherDialogs
{
	public partial class ComponentDeletionForm : Form
	{
		protected TelmeVan.Access.Common.DeleteDialogResult _deleteDialogResult;

		protected DataGridViewTextBoxColumn _dataGridViewColumnType;

		protected DataGridViewTextBoxColumn _dataGridViewColumnDeletedItem;

		protected DataGridViewTextBoxColumn _dataGridViewColumnName;

		protected DataGridViewTextBoxColumn _dataGridViewColumnDescription;

		private System.ComponentModel.IContainer components;

		protected System.Windows.Forms.Label _labelInstructions;

		protected System.Windows.Forms.DataGridView _dataGridViewRelatedItems;

		protected System.Windows.Forms.Button _buttonCancel;

		protected System.Windows.Forms.Button _buttonDelete;

		public DeleteDialogResult DeleteDialogResult
		{
			get
			{
				return _deleteDialogResult;
			}
		}

		public DataGridViewTextBoxColumn DataGridViewColumnType
		{
			get
			{
				return _dataGridViewColumnType;
			}
			set
			{
				_dataGridViewColumnType = value;
			}
		}

		public DataGridViewTextBoxColumn DataGridViewColumnDeletedItem
		{
			get
			{
				return _dataGridViewColumnDeletedItem;
			}
			set
			{
				_dataGridViewColumnDeletedItem = value;
			}
		}

		public DataGridViewTextBoxColumn DataGridViewColumnName
		{
			get
			{
				return _dataGridViewColumnName;
			}
			set
			{
				_dataGridViewColumnName = value;
			}
		}

		public DataGridViewTextBoxColumn DataGridViewColumnDescription
		{
			get
			{
				return _dataGridViewColumnDescription;
			}
			set
			{
				_dataGridViewColumnDescription = value;
			}
		}

		public DataGridView RelatedItemsView
		{
			get
			{
				return _dataGridViewRelatedItems;
			}
		}

		public ComponentDeletionForm()
		{
			this.InitializeComponent();
			this._deleteDialogResult = new DeleteDialogResult();
		}

		protected void BuildDataGridView()
		{
			this._dataGridViewColumnDeletedItem = new DataGridViewTextBoxColumn();
			this._dataGridViewColumnDeletedItem.HeaderText = ResUI.Item_For_Deletion;
			this._dataGridViewColumnDeletedItem.ReadOnly = true;
			this._dataGridViewColumnDeletedItem.SortMode = DataGridViewColumnSortMode.Automatic;
			this._dataGridViewColumnDeletedItem.Width = 140;
			this._dataGridViewColumnType = new DataGridViewTextBoxColumn();
			this._dataGridViewColumnType.HeaderText = ResUI.Related_Item_Type;
			this._dataGridViewColumnType.ReadOnly = true;
			this._dataGridViewColumnType.SortMode = DataGridViewColumnSortMode.Automatic;
			this._dataGridViewColumnType.Width = 140;
			this._dataGridViewColumnName = new DataGridViewTextBoxColumn();
			this._dataGridViewColumnName.HeaderText = ResUI.Related_Item;
			this._dataGridViewColumnName.ReadOnly = true;
			this._dataGridViewColumnName.SortMode = DataGridViewColumnSortMode.Automatic;
			this._dataGridViewColumnName.Width = 140;
			this._dataGridViewColumnDescription = new DataGridViewTextBoxColumn();
			this._dataGridViewColumnDescription.HeaderText = ResUI.Related_Item_Description;
			this._dataGridViewColumnDescription.ReadOnly = true;
			this._dataGridViewColumnDescription.SortMode = DataGridViewColumnSortMode.Automatic;
			this._dataGridViewColumnDescription.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			this._dataGridViewRelatedItems.Columns.Add(this._dataGridViewColumnDeletedItem);
			this._dataGridViewRelatedItems.Columns.Add(this._dataGridViewColumnType);
			this._dataGridViewRelatedItems.Columns.Add(this._dataGridViewColumnName);
			this._dataGridViewRelatedItems.Columns.Add(this._dataGridViewColumnDescription);
		}

		private static void ListAllAlarmAckTriggersForDeletingSite(TelmeVan.Premisys.PremisysDataContext context, Site site, Dictionary<int, AlarmAckTrigger> mapAlarmTriggersToDelete)
		{
			foreach (Channel siteChannel in site.SiteChannels)
			{
				ComponentDeletionForm.ListAllAlarmAckTriggersForDeletingChannel(context, siteChannel, mapAlarmTriggersToDelete);
			}
		}

		private static void ListAllAlarmAckTriggersForDeletingChannel(TelmeVan.Premisys.PremisysDataContext context, Channel channel, Dictionary<int, AlarmAckTrigger> mapAlarmTriggersToDelete)
		{
			if (channel.ChannelScps != null)
			{
				foreach (SCP channelScp in channel.ChannelScps)
				{
					ComponentDeletionForm.ListAllAlarmAckTriggersForDeletingController(context, channelScp, channelScp, mapAlarmTriggersToDelete);
				}
			}
		}

		private static void ListAllAlarmAckTriggersForDeletingController(TelmeVan.Premisys.PremisysDataContext context, SCP controller, AccessBO single, Dictionary<int, AlarmAckTrigger> mapAlarmAckTriggers)
		{
			string uiId = single.GetType().ToString();
			if ((uiId == typeof(Door).ToString() || uiId == typeof(Elevator).ToString()))
			{
				uiId = typeof(ACR).ToString();
			}
			var query =
			from ackTriggers in context.AlarmAckTriggers
			join sourceTypes in context.TransactionSourceTypes on ackTriggers.SourceType_ID equals sourceTypes.SourceType_ID
			where (sourceTypes.UI_ID == uiId && (int?)ackTriggers.SourceItemDBID == (int?)single.Node_ID)
			select ackTriggers;
			System.Collections.Generic.IEnumerable<TelmeVan.Premisys.AlarmAckTrigger> list = (
			from at in query.ToList()
			where !at.Node.IsSystemGenerated
			select at).ToList();
			foreach (TelmeVan.Premisys.AlarmAckTrigger alarmAckTrigger in list)
			{
				AlarmAckTrigger ackTrigger = new AlarmAckTrigger(alarmAckTrigger.AlarmAckTrigger_ID);
				if (ackTrigger.AlarmAckTriggerID == -1 || mapAlarmAckTriggers.ContainsKey(ackTrigger.AlarmAckTriggerID))
				{
					continue;
				}
				mapAlarmAckTriggers.Add(ackTrigger.AlarmAckTriggerID, ackTrigger);
			}
			if (single == controller)
			{
				foreach (SIO scpSio in controller.SCPSios)
				{
					ComponentDeletionForm.ListAllAlarmAckTriggersForDeletingController(context, controller, scpSio, mapAlarmAckTriggers);
				}
				foreach (Door scpDoor in controller.SCPDoors)
				{
					ComponentDeletionForm.ListAllAlarmAckTriggersForDeletingController(context, controller, scpDoor, mapAlarmAckTriggers);
				}
				foreach (Elevator scpElevator in controller.SCPElevators)
				{
					ComponentDeletionForm.ListAllAlarmAckTriggersForDeletingController(context, controller, scpElevator, mapAlarmAckTriggers);
				}
				foreach (ControlPoint scpControlPoint in controller.SCPControlPoints)
				{
					ComponentDeletionForm.ListAllAlarmAckTriggersForDeletingController(context, controller, scpControlPoint, mapAlarmAckTriggers);
				}
				foreach (MonitorPoint scpMonitorPoint in controller.SCPMonitorPoints)
				{
					ComponentDeletionForm.ListAllAlarmAckTriggersForDeletingController(context, controller, scpMonitorPoint, mapAlarmAckTriggers);
				}
			}
		}

		private static void ListAllGlobalTriggersForDeletingSite(TelmeVan.Premisys.PremisysDataContext context, Site site, System.Collections.Generic.Dictionary<int, Trigger> mapGlobalTriggersToDelete)
		{
			foreach (Channel siteChannel in site.SiteChannels)
			{
				ComponentDeletionForm.ListAllGlobalTriggersForDeletingChannel(context, siteChannel, mapGlobalTriggersToDelete);
			}
		}

		private static void ListAllGlobalTriggersForDeletingChannel(TelmeVan.Premisys.PremisysDataContext context, Channel channel, System.Collections.Generic.Dictionary<int, Trigger> mapGlobalTriggersToDelete)
		{
			if (channel.ChannelScps != null)
			{
				foreach (SCP channelScp in channel.ChannelScps)
				{
					ComponentDeletionForm.ListAllGlobalTriggersForDeletingController(context, channelScp, channelScp, mapGlobalTriggersToDelete);
				}
			}
		}

		private static void ListAllGlobalTriggersForDeletingController(TelmeVan.Premisys.PremisysDataContext context, SCP controller, AccessBO single, System.Collections.Generic.Dictionary<int, Trigger> mapGlobalTriggers)
		{
			string uiId = single.GetType().ToString();
			var query =
			from triggers in context.GlobalTriggers
			join namespaces in context.NameSpaces on triggers.SourceNamespace_ID equals namespaces.NameSpace_ID
			where (namespaces.UI_ID == uiId && (int?)triggers.SourceItem_ID == (int?)single.Node_ID)
			select triggers;
			System.Collections.Generic.IEnumerable<TelmeVan.Premisys.GlobalTrigger> list = (
			from t in query.ToList()
			where !t.Node.IsSystemGenerated
			select t).ToList();
			foreach (TelmeVan.Premisys.GlobalTrigger globalTrigger in list)
			{
				Trigger trigger = new Trigger(globalTrigger.GlobalTrigger_ID);
				if (trigger.TriggerId == -1 || mapGlobalTriggers.ContainsKey((int)trigger.TriggerId))
				{
					continue;
				}
				mapGlobalTriggers.Add((int)trigger.TriggerId, trigger);
			}
			if (single == controller)
			{
				foreach (SIO scpSio in controller.SCPSios)
				{
					ComponentDeletionForm.ListAllGlobalTriggersForDeletingController(context, controller, scpSio, mapGlobalTriggers);
				}
				foreach (Door scpDoor in controller.SCPDoors)
				{
					ComponentDeletionForm.ListAllGlobalTriggersForDeletingController(context, controller, scpDoor, mapGlobalTriggers);
				}
				foreach (Elevator scpElevator in controller.SCPElevators)
				{
					ComponentDeletionForm.ListAllGlobalTriggersForDeletingController(context, controller, scpElevator, mapGlobalTriggers);
				}
				foreach (ControlPoint scpControlPoint in controller.SCPControlPoints)
				{
					ComponentDeletionForm.ListAllGlobalTriggersForDeletingController(context, controller, scpControlPoint, mapGlobalTriggers);
				}
				foreach (MonitorPoint scpMonitorPoint in controller.SCPMonitorPoints)
				{
					ComponentDeletionForm.ListAllGlobalTriggersForDeletingController(context, controller, scpMonitorPoint, mapGlobalTriggers);
				}
			}
		}

		private static void ListAllControllerTriggers(TelmeVan.Premisys.PremisysDataContext context, System.Collections.Generic.Dictionary<int, Trigger> triggersToDelete, IQueryable<TelmeVan.Premisys.GlobalTrigger> controllerTriggerQuery)
		{
			foreach (TelmeVan.Premisys.GlobalTrigger globalTrigger in controllerTriggerQuery)
			{
				Trigger trigger = new Trigger(globalTrigger.GlobalTrigger_ID);
				if (triggersToDelete.ContainsKey((int)trigger.TriggerId))
				{
					continue;
				}
				triggersToDelete.Add((int)trigger.TriggerId, trigger);
				var query =
				from triggers in context.GlobalTriggers
				join sourceTypes in context.TransactionSourceTypes on triggers.SourceType_ID equals sourceTypes.SourceType_ID
				where (sourceTypes.UI_ID == typeof(Trigger).ToString() && (int?)triggers.SourceItem_ID == (int?)(int)trigger.TriggerId)
				select triggers;
				if (query.Any())
				{
					ComponentDeletionForm.ListAllControllerTriggers(context, triggersToDelete, query);
				}
			}
		}

		private void _buttonDelete_Click(object sender, EventArgs e)
		{
			this._deleteDialogResult.Result = DialogResult.OK;
			if (this._dataGridViewRelatedItems.Rows.Count > 0)
			{
				foreach (DataGridViewRow row in this._dataGridViewRelatedItems.Rows)
				{
					TelmeVan.Access.Common.AccessBO accessBO = (TelmeVan.Access.Common.AccessBO)row.Tag;
					accessBO.Delete();
					this._deleteDialogResult.DeletedItems.Add(accessBO);
				}
			}
		}

		private void _buttonCancel_Click(object sender, EventArgs e)
		{
			this._deleteDialogResult.Result = DialogResult.Cancel;
			this.Close();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ComponentDeletionForm));
			this._labelInstructions = new System.Windows.Forms.Label();
			this._dataGridViewRelatedItems = new System.Windows.Forms.DataGridView();
			this._buttonCancel = new System.Windows.Forms.Button();
			this._buttonDelete = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this._dataGridViewRelatedItems)).BeginInit();
			this.SuspendLayout();
			// 
			// _labelInstructions
			// 
			resources.ApplyResources(this._labelInstructions, "_labelInstructions");
			this._labelInstructions.Name = "_labelInstructions";
			// 
			// _dataGridViewRelatedItems
			// 
			this._dataGridViewRelatedItems.AllowUserToAddRows = false;
			this._dataGridViewRelatedItems.AllowUserToDeleteRows = false;
			this._dataGridViewRelatedItems.AllowUserToResizeRows = false;
			resources.ApplyResources(this._dataGridViewRelatedItems, "_dataGridViewRelatedItems");
			this._dataGridViewRelatedItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this._dataGridViewRelatedItems.MultiSelect = false;
			this._dataGridViewRelatedItems.Name = "_dataGridViewRelatedItems";
			this._dataGridViewRelatedItems.RowHeadersVisible = false;
			this._dataGridViewRelatedItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this._dataGridViewRelatedItems.ShowEditingIcon = false;
			// 
			// _buttonCancel
			// 
			resources.ApplyResources(this._buttonCancel, "_buttonCancel");
			this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this._buttonCancel.Name = "_buttonCancel";
			this._buttonCancel.UseVisualStyleBackColor = true;
			this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
			// 
			// _buttonDelete
			// 
			resources.ApplyResources(this._buttonDelete, "_buttonDelete");
			this._buttonDelete.DialogResult = System.Windows.Forms.DialogResult.OK;
			this._buttonDelete.Name = "_buttonDelete";
			this._buttonDelete.UseVisualStyleBackColor = true;
			this._buttonDelete.Click += new System.EventHandler(this._buttonDelete_Click);
			// 
			// ComponentDeletionForm
			// 
			this.AcceptButton = this._buttonCancel;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this._buttonCancel;
			this.Controls.Add(this._dataGridViewRelatedItems);
			this.Controls.Add(this._labelInstructions);
			this.Controls.Add(this._buttonDelete);
			this.Controls.Add(this._buttonCancel);
			this.Name = "ComponentDeletionForm";
			((System.ComponentModel.ISupportInitialize)(this._dataGridViewRelatedItems)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
