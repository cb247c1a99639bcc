/*
 * Base panel for status tabs that fetch hardware status reports through an AccessEventClient and
 * show them. UpdateStatusStart connects if needed, attaches one event handler, subscribes with a
 * filter from the subclass and then sends the request. UpdateStatusStop detaches the handler and
 * unsubscribes. Incoming events are marshalled onto the UI thread, screened by ValidReportType,
 * cast to SCPReplyStatusReportBase and passed to HandleHardwareStatusReport. Subclasses must
 * override BuildHardwareStatusRequestFilter, IssueHardwareStatusRequest, ValidReportType and
 * HandleHardwareStatusReport, because the base versions throw NotImplementedException.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Resources;
using TelmeVan.Controls.Logic;
using TelmeVan.BusinessObject;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.CommandClasses;
using TelmeVan.Access.Common.CommandClasses.DatagramCommands;
using TelmeVan.Access.Common.ReportClasses;
using TelmeVan.Access.Common.ReplyClasses.StatusReportClasses;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Common.Messaging;
using TelmeVan.Common.Messaging.Logging;

namespace TelmeVan.AccessUI
{
    public class HardwareStatusBase : ActionsBase
    {
        /// <summary>
        /// Only the methods constructor creates this client, so UpdateStatusStart and
        /// UpdateStatusStop need an instance built that way; otherwise the field is null.
        /// </summary>
        protected AccessEventClient _hardwareStatusClient;

        private System.ComponentModel.IContainer components;

        public HardwareStatusBase()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        public HardwareStatusBase(IMainFormAccessMethods methods) : base(methods)
        {
            InitializeComponent();
            _hardwareStatusClient = new AccessEventClient();
        }

        #region UpdateStatus virtuals
        protected override void UpdateStatusStart()
        {
            if(_hardwareStatusClient.IsConnectRequired)
                _hardwareStatusClient.Connect(false);

            if (_hardwareStatusClient.IsAvailable)
            {
                // Removing the handler before adding it keeps a single subscription, so repeated
                // starts do not deliver each report more than once.
                _hardwareStatusClient.HardwareStatusEventReceived -=
                    new AccessHardwareStatusEventHandler(_HardwareStatusClient_HardwareStatusEventReceived);
                _hardwareStatusClient.HardwareStatusEventReceived +=
                    new AccessHardwareStatusEventHandler(_HardwareStatusClient_HardwareStatusEventReceived);

                // Subscribes before the request is sent, so a reply that arrives right away still
                // passes through the filter and reaches the handler.
                _hardwareStatusClient.SubscribeToHardwareStatusEvents(BuildHardwareStatusRequestFilter());

                IssueHardwareStatusRequest();
            }
            else
                AppContext.One.Logger.Log("Event Client Not Available.  Unable to request hardware status report.");
        }

        protected override void UpdateStatusStop()
        {
            // If the client is no longer available, nothing is detached or unsubscribed, and the
            // handler stays attached.
            if (_hardwareStatusClient.IsAvailable)
            {
                _hardwareStatusClient.HardwareStatusEventReceived -=
                    new AccessHardwareStatusEventHandler(_HardwareStatusClient_HardwareStatusEventReceived);

                _hardwareStatusClient.UnsubscribeToHardwareStatusEvents();
            }
        }

        [Localizable(false)]
        protected virtual AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            throw new NotImplementedException("Inheritor must implement.");
        }

        [Localizable(false)]
        protected virtual void IssueHardwareStatusRequest()
        {
            throw new NotImplementedException("Inheritor must implement.");
        }

        [Localizable(false)]
        protected virtual Boolean ValidReportType(MercurySCPReplyType replyType)
        {
            throw new NotImplementedException("Inheritor must implement.");
        }

        /// <summary>
        /// By default this depends only on whether _Asi.EventClient is available, not on this
        /// panel's own client or on the report.
        /// </summary>
        protected virtual bool CanUnsubscribe(MercurySCPReplyType replyType, SCPReplyStatusReportBase report)
        {
            return _Asi.EventClient.IsAvailable;
        }

        [Localizable(false)]
        protected virtual void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {
            throw new NotImplementedException("Inheritor must implement.");
        }
        #endregion
        #region event handlers
        /// <summary>
        /// May be raised on the event client's thread. In that case it re-enters itself through
        /// Invoke on the tab control's UI thread, and Invoke blocks until that call returns.
        /// </summary>
        public void _HardwareStatusClient_HardwareStatusEventReceived(object sender, 
            AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
        {
            if (_TabControlActions.InvokeRequired)
            {
                AccessHardwareStatusEventHandler update = _HardwareStatusClient_HardwareStatusEventReceived;
                _TabControlActions.Invoke(update, new object[] {sender, args, statusEvent});
            }
            else
            {               
                // make sure this is the right type of report for this form
                if((ValidReportType(statusEvent.ReplyType)))
                {
                    // downcast event's SCPReply to underlying report packet (all are derived from SCPReplyStatusReportBase)
                    SCPReplyStatusReportBase report = (SCPReplyStatusReportBase)statusEvent.Reply.ReplyData;
                    // Reached only after ValidReportType accepts the reply type; other reports are
                    // dropped without notice. The cast above throws if ReplyData does not derive
                    // from SCPReplyStatusReportBase.
                    HandleHardwareStatusReport(report);
                }
            }
        }
        #endregion
        #region ActionsBase inherited methods
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			// Always runs, so the inherited controls are released even when disposing is false.
			base.Dispose( disposing );
		}
		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HardwareStatusBase));
            this._TabControlActions.SuspendLayout();
            this._TabPageStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this.SuspendLayout();
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._ToolTip.SetToolTip(this._LabelInstructions, resources.GetString("_LabelInstructions.ToolTip"));
            // 
            // _LabelImage
            // 
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            this._ToolTip.SetToolTip(this._LabelImage, resources.GetString("_LabelImage.ToolTip"));
            // 
            // _TabControlActions
            // 
            resources.ApplyResources(this._TabControlActions, "_TabControlActions");
            this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
            // 
            // _TabPageStatus
            // 
            resources.ApplyResources(this._TabPageStatus, "_TabPageStatus");
            this._ToolTip.SetToolTip(this._TabPageStatus, resources.GetString("_TabPageStatus.ToolTip"));
            // 
            // _ButtonUpdateStatus
            // 
            resources.ApplyResources(this._ButtonUpdateStatus, "_ButtonUpdateStatus");
            this._ToolTip.SetToolTip(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.ToolTip"));
            // 
            // _ButtonClose
            // 
            resources.ApplyResources(this._ButtonClose, "_ButtonClose");
            this._ToolTip.SetToolTip(this._ButtonClose, resources.GetString("_ButtonClose.ToolTip"));
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "HardwareStatusBase";
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this._TabControlActions.ResumeLayout(false);
            this._TabPageStatus.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion
        #endregion ActionsBase inherited methods
    }
}
