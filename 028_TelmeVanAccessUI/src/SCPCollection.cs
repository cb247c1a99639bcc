using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;
using ChangeType = TelmeVan.AccessUI.DataChangedFlag;

namespace TelmeVan.AccessUI
{
    public class SCPCollection : AccessMonitoringCollection
    {
        private readonly int _channelId = -1;
        private readonly int _siteId = -1;
        
        /// <summary>
        /// Initializes a new instance of the <see cref="SCPCollection"/> class based on specified parameters.
        /// </summary>
        /// <param name="nodeCurrent"> The node. </param>
        /// <param name="maxIndex"> The max index. </param>
        public SCPCollection(LinkNode nodeCurrent, int maxIndex) :
            base(nodeCurrent, maxIndex)
        {
            // The site is three levels up from this node and the channel is its direct parent, so
            // the tree shape must stay Site, ?, Channel, SCPs.
            _siteId = nodeCurrent.Parent.Parent.Parent.Id;
            _channelId = nodeCurrent.Parent.Id;

            // Read runs before the status map is filled, because the map is built from the loaded
            // panels.
            Read();

            // A fresh map is created here, while the object-based constructor adds to the one the
            // base supplies. Each SCP_ID is cast to short and added once, starting offline, even
            // if duplicates are read.
            _mapControllerToOnlineStatus = new Dictionary<short, bool>();
            foreach (SCP panel in this)
            {
                if (!_mapControllerToOnlineStatus.ContainsKey((short)panel.SCP_ID))
                {
                    _mapControllerToOnlineStatus.Add((short)panel.SCP_ID, false);
                }
            }
            _ReportType = StatusReportType.Panel;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SCPCollection"/> class based on specified parameters.
        /// </summary>
        /// <param name="parent"> The parent. </param>
        public SCPCollection(object parent) :
            base(((Channel)parent).ChannelId, parent, "SCPS")
        {
            var channel = (Channel)parent;

            _siteId = channel.SiteId;
            _channelId = channel.ChannelId;
            ReadCreateIfAbsent();
            foreach (SCP panel in this)
            {
                if (!_mapControllerToOnlineStatus.ContainsKey((short)panel.SCP_ID))
                {
                    _mapControllerToOnlineStatus.Add((short)panel.SCP_ID, false);
                }
            }
            _ReportType = StatusReportType.Panel;
        }

        public override int MenuMask
        {
            get
            {
                // The channel type flags stay false when the node has no parent, so only the count
                // limits apply.
                bool isModemChannel = false;
                bool isTapChannel = false;
                if (_linkNode.Parent != null)
                {
                    if (_linkNode.Parent.AccessObjectLink == null)
                    {
                        _linkNode.Parent.AccessObjectLink =
                            LinkNodeManager.CreateAccessObject(_linkNode.Parent);
                    }
                    Channel channel = (Channel)_linkNode.Parent.AccessObjectLink;

                    // A network comm type marks the channel as the kind that is limited to one
                    // panel in the check below.
                    if (channel.CommTypeId == (int)AccessCommType.CommTypeNetwork)
                    {
                        isTapChannel = true;
                    }
                    else if (channel.CommTypeId == (int)AccessCommType.CommTypeModem)
                    {
                        isModemChannel = true;
                    }
                }
                int controllerCount = 0;
                int allowedCount = 0;
                int ralvariaControllerCount = this.ToList().Cast<SCP>().Count(s => s.SCPType == (int)SCPTypeCode.SCPTypeCodeRalvariaController);
                bool reaerCountMetLessLimit = false;
                using(var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    allowedCount = AccessCommonLookup.ReadMaxCount("RalvariaControllersPerChannel");

                    var controllerIds = this.ToList().Cast<SCP>().Select(s => s.SCP_ID).ToList();
                    // This is true when any reader on these controllers has a configuration type
                    // strictly between _3TECHWIEGAND and _GALLAGHER. Either bound is excluded.
                    reaerCountMetLessLimit = context.AccessControlReaders.Any(s =>
                                           controllerIds.Contains((int)s.SCP_ID) &&
                                           (s.Reader_Cfg_ID > (int)ReaderType._3TECHWIEGAND && s.Reader_Cfg_ID < (int)ReaderType._GALLAGHER));

                    // This counts non-Ralvaria controllers across the whole database, not only
                    // this channel, so MaxIndex acts as a system-wide limit.
                    controllerCount = context.SCPs.Count(s => s.SCPType_ID != (short?)(int)SCPTypeCode.SCPTypeCodeRalvariaController);
                }
                int returnValue = Constant.MenuChannelNodeAddChild;
                // The panel item is offered in two cases. The first is when fewer than MaxIndex
                // non-Ralvaria controllers exist system-wide, no Ralvaria controller is on this
                // channel, a network channel does not already hold one panel and a modem channel
                // does not already hold eight. The second is when the system is at MaxIndex or
                // this channel already has a Ralvaria controller, as long as the channel's
                // Ralvaria count stays under the configured per-channel maximum.
                if ((controllerCount < MaxIndex ) && ((!isTapChannel || Count != 1) && (!isModemChannel || Count != 8) && (ralvariaControllerCount == 0)) ||
                    ((controllerCount >= MaxIndex || ralvariaControllerCount > 0)  && ralvariaControllerCount < allowedCount))
                {
                    returnValue |= Constant.MenuChannelNodeAddChildSCP;
                }
                
                // Status and ping need at least one panel, and both are withheld while any such
                // reader exists.
                if ((Count > 0) && !reaerCountMetLessLimit)
                {
                    //The Status menu item is not displayed when ralvaria readers are present in the system
                    returnValue |= Constant.MenuChannelNodeReportStatus;
                    returnValue |= Constant.MenuControllerNodePingController;
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the specified site ID.
        /// </summary>
        /// <value> The  Site ID. </value>
        public int SITE_ID
        {
            get { return _siteId; }
        }

        /// <summary>
        /// Gets the channel ID.
        /// </summary>
        /// <value> The  Channel ID. </value>
        public int Channel_ID
        {
            get { return _channelId; }
        }

        public new SCP this[int index]
        {
            get { return (SCP)List[index]; }
            set { List[index] = value; }
        }

        /// <summary>
        /// Called to okay a child node to be refreshed. Some child nodes take up
        /// Mercury memory so when adding another child, the parent channel has to be
        /// refreshed.
        /// </summary>
        /// <returns>True if a refresh is needed.</returns>
        public override bool IsRefreshNeededForAddChild()
        {
            bool bResult = false;

            if (_linkNode.Parent.AccessObjectLink == null)
            {
                _linkNode.Parent.AccessObjectLink =
                    LinkNodeManager.CreateAccessObject(_linkNode.Parent);
            }
            Channel channel = (Channel)_linkNode.Parent.AccessObjectLink;

            // A channel that has not been updated locally is about to get its first panels, so it
            // always needs a refresh to get its Mercury index set. Otherwise the channel decides
            // for itself.
            if (channel.DataChanged != ChangeType.EntityUpdatedLocally)
            {
                // In this case the child panel(s) are going to be created for 
                // the first time so we need the Mercury index set on the parent channel

                bResult = true;
            }
            else
            {
                // Add the BO entered data to the coll on the ICF 
                // prior to refreshing the channel.
                bResult = channel.IsRefreshNeededForAddChild();
            }
            return bResult;
        }

        /// <summary>
        /// Creates a new Controller configuration and adds to the collection.
        /// </summary>
        /// <returns>The new SCP.</returns>
        public override object AddChild()
        {
            SCP scp = null;
            try
            {
                int nextID =
                    FindNextDatabaseID("SCP", "SCP_ID");
                // A result of -1 means no ID was available, and null is returned without adding
                // anything.
                if(nextID != -1)
                {
                    scp = new SCP(nextID, this);
                    Add(scp);
                }
            }
            catch(IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch(Exception ex)
            {
                // Any other failure is traced and wrapped before it goes to the handler, so
                // callers see an AccessAddChildException.
                ex.WriteToTrace();
                AccessAddChildException exAACE = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild,
                                                                              ex);
                if (AppContext.One.ExHandler.Handle(exAACE))
                {
                    throw exAACE;
                }
            }

            return scp;
        }

        /// <summary>
        /// Populates the collection object.
        /// </summary>
        /// <param name="connection"> SQL connection. </param>
        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            SqlCommand command = new SqlCommand(AccessStoredProcedure.AccessSPSCPRead, connection);
            command.CommandType = CommandType.StoredProcedure;

            // first parameter is SCP ID. -1 returns all
            SqlParameter param = new SqlParameter(AccessStoredProcedure.AccessSPParameterScpId, System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetInt(param, -1);
            command.Parameters.Add(param);

            // second parameter is channel ID. -1 returns all
            param = new SqlParameter(AccessStoredProcedure.AccessSPParameterChannelId, System.Data.SqlDbType.SmallInt);
            // Only this channel's panels are loaded, while the SCP and site filters stay at -1 for
            // "all".
            SqlParamHelper.SetInt(param, _channelId);
            command.Parameters.Add(param);

            // third parameter is SITE ID .-1 returns all
            param = new SqlParameter(AccessStoredProcedure.AccessSPParameterSiteId, System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetInt(param, -1);
            command.Parameters.Add(param);

            using(SqlDataReader dataReader = command.ExecuteReader())
            {
                while(dataReader.Read())
                {
                    int nextScpId = SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnScpId]);
                    int nextScpCode = SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnSchScpTypeId]);
                    List<IpAddressRange> rangeList = new List<IpAddressRange>();
                    // DHCP ranges are only loaded for Omni-family and Ralvaria controllers. Every
                    // other type gets an empty range list.
                    if (nextScpCode == (int)SCPTypeCode.SCPTypeCodeOmni ||
                        nextScpCode == (int)SCPTypeCode.SCPTypeCodeOmni2E ||
                        nextScpCode == (int)SCPTypeCode.SCPTypeCodeOmni2EWNetworking ||
                        nextScpCode == (int)SCPTypeCode.SCPTypeCodeOmni4E ||
                        nextScpCode == (int)SCPTypeCode.SCPTypeCodeOmni4EWNetworking ||
                        nextScpCode == (int)SCPTypeCode.SCPTypeCodeOmni4EPlus ||
                        nextScpCode == (int)SCPTypeCode.SCPTypeCodeOmni4EPlusWNetworking ||
                        nextScpCode == (int)SCPTypeCode.SCPTypeCodeRalvariaController)
                    {
                        // Each qualifying row opens its own data context while the SqlDataReader
                        // is still open.
                        using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                        {
                            var ipNumsTable = 
                                (from ranges in context.DhcpRanges where ranges.SCP_ID == nextScpId select new IpAddressRange(new IPAddress(ranges.StartAddress), new IPAddress(ranges.EndAddress)));
                            rangeList = ipNumsTable.ToList();
                        }
                    }
                    // The channel collection two levels up is created on demand so that the
                    // redundant-channel object can be tied to it.
                    LinkNode parent = _linkNode.Parent.Parent;
                    if (parent.AccessCollectionLink == null)
                    {
                        parent.AccessCollectionLink =
                            LinkNodeManager.CreateAccessCollection(parent);
                    }
                    ChannelCollection channelCollection = (ChannelCollection)parent.AccessCollectionLink;
                    Add(new SCP(
                        nextScpId,
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnChannelId]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnSiteId]),
                        nextScpCode,
                        dataReader[AccessDBColumn.AccessDBColumnTimeZoneRegionId].ToString().Trim(),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnPollDelay]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnPhysicalAddress]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnRetryCount]),
                        dataReader[AccessDBColumn.AccessDBColumnCommunicationLocation].ToString().Trim(),
                        dataReader[AccessDBColumn.AccessDBColumnExtendedCommunicationLocation].ToString().Trim(),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnOfflineTime]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnAltModemPortNumber]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnAltModemPortEnable]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnAltModemCommAccess]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnAltModemRetryCount]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnAltModemPollDelay]),
                        dataReader[AccessDBColumn.AccessDBColumnAltModemLocation].ToString().Trim(),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnSioCom1Location]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnSioDriver]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnSioReplyTimeout]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnSioBaudRate]),
                        SqlParamHelper.GetShort(dataReader[AccessDBColumn.AccessDBColumnCardDatabaseId]),
                        (int)SqlParamHelper.GetShort(dataReader[AccessDBColumn.AccessDBColumnMemoryId]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnControllerTransactionLimit]),
                        new Channel((int)SqlParamHelper.GetShort(dataReader[AccessDBColumn.AccessDBColumnRedundantChannelId]),
                            SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnSiteId]),
                            true, channelCollection),
                        SqlParamHelper.GetBool(dataReader[AccessDBColumn.AccessDBColumnIsDownstreamEnabled], false),
                        rangeList,
                        (AddressingMode) (int)SqlParamHelper.GetShort(dataReader[AccessDBColumn.AccessDBColumnAddressingMode]),
                        SqlParamHelper.GetBool(dataReader[AccessDBColumn.AccessDBColumnIsPolling], true),
                        SqlParamHelper.GetBool(dataReader[AccessDBColumn.AccessDBColumnOverwatchEnabled], false),
                        SqlParamHelper.GetString(dataReader[AccessDBColumn.AccessDBColumnOverwatchUsername]),
                        SqlParamHelper.GetString(dataReader[AccessDBColumn.AccessDBColumnOverwatchPassword]),
                        SqlParamHelper.GetString(dataReader[AccessDBColumn.AccessDBColumnOverwatchPasswordVector]),
                        SqlParamHelper.GetInt(dataReader[AccessDBColumn.AccessDBColumnOverwatchMqttPort]),
                        this));
                }
            }
        }

        /// <summary>
        /// Deletes the dialog.
        /// </summary>
        /// <returns>Returns a DialogResult enum when deletion is complete.</returns>
        public override DeleteDialogResult DeleteDialog()
        {
            DeleteDialogResult ddr = new DeleteDialogResult();

            try
            {
                // first, check if there are dependent objects
                using (var deleteForm = new ComponentCollectionDeletionForm(this))
                {
                    // The confirmation form is shown only when dependent items exist, and children
                    // are deleted only after OK. With no dependents the base delete dialog is used
                    // instead.
                    if (deleteForm.RelatedItemsView.Rows.Count > 0)
                    {
                        deleteForm.ShowDialog();
                        ddr = deleteForm.DeleteDialogResult;
                        if (ddr.Result == DialogResult.OK)
                        {
                            DeleteChildren();
                        }
                    }
                    else
                    {
                        ddr = base.DeleteDialog();
                    }
                }
            }
            catch (DeleteDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch(Exception ex)
            {
                DeleteDataException exDD =
                    new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete,
                        new object[] {GetType().Name});
                if(AppContext.One.ExHandler.Handle(exDD))
                {
                    throw exDD;
                }
            }

            return ddr;
        }

        /// <summary>
        /// Retrieves Panel's a host name or the channel a host name that is used to restore the hardware status.
        /// </summary>
        /// <returns></returns>
        protected override string RetrieveComputerName()
        {
            LinkNode linkNode = Link.Parent;

            if(linkNode.AccessObjectLink == null)
            {
                linkNode.AccessObjectLink =
                    LinkNodeManager.CreateAccessObject(linkNode);
            }
            Channel channel = (Channel)linkNode.AccessObjectLink;

            // The result is trimmed because the channel's stored computer name may carry padding.
            return channel.ComputerName.Trim();
        }

        /// <summary>
        /// Creates an instance of type AccessTransactionSubscriptionFilterSpec and assigns the appropriate node ID, channel ID, and panel ID
        /// </summary>
        /// <returns>Returns an instance of the AccessTransactionSubscriptionFilterSpec</returns>
        protected override AccessTransactionSubscriptionFilterSpec BuildTransactionFilterSpecification()
        {
            AccessTransactionSubscriptionFilterSpec accessTransactionFilter = new AccessTransactionSubscriptionFilterSpec();
            // The namespace is taken from the first panel, so this must not be called on an empty
            // collection.
            accessTransactionFilter.AddNamespaceID(this[0].NameSpaceID);
            accessTransactionFilter.AddChannelID((short)_channelId);
            foreach (AccessBO panel in this)
            {
                accessTransactionFilter.AddPanelID(panel.Node_ID);
            }
            return accessTransactionFilter;
        }

        /// <summary>
        /// Creates an instance of type AccessHardwareStatusFilterSpec and assigns the appropriate node ID, channel ID, and panel ID
        /// </summary>
        /// <returns>Returns an instance of the AccessHardwareStatusFilterSpec</returns>
        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusFilterSpecification()
        {
            AccessHardwareStatusFilterSpec accessHardwareStatusFilter = new AccessHardwareStatusFilterSpec();
            accessHardwareStatusFilter.AddReplyType(MercurySCPReplyType.MercuryReplyPanelStatus);
            accessHardwareStatusFilter.AddChannelID((short)_channelId);
            foreach (AccessBO panel in this)
            {
                accessHardwareStatusFilter.AddPanelID(panel.Node_ID);
            }
            return accessHardwareStatusFilter;
        }

        /// <summary>
        /// Issues a Status Request on panel(s).
        /// </summary>
        /// <param name="firstIndex"> Index of first access-point to check. </param>
        /// <param name="lastIndex"> Index of last access-point to check.  </param>
        /// <param name="computerName"> Name of host of server to use. </param>
        protected override void IssueHardwareStatusRequest(short firstIndex, short lastIndex, string computerName)
        {
            // The expected reply count includes Ralvaria controllers, even though no request is
            // sent to them.
            _StatusesRequested = (short) Count;
            // Ralvaria controllers are skipped and get no status request.
            foreach (SCP panel in this.Cast<SCP>().Where(s => s.SCPType != (int)SCPTypeCode.SCPTypeCodeRalvariaController))
            {
                _IAsi.StatusRequestScpId(Convert.ToInt16(panel.SCP_ID), computerName);
            }
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // Only panel-status replies are counted for this collection.
            return (replyType == MercurySCPReplyType.MercuryReplyPanelStatus);
        }
    }
}
