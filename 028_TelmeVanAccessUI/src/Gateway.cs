/*
 * Represents one gateway as a tree business object: it keeps the gateway's settings in an
 * NdeGateways row, keeps the list of lock devices linked to it in NdeGatewayAssociations, and
 * pushes changes to the physical gateway through the gateway management service. The constructors
 * either read an existing gateway or set defaults, read or create the record, and copy settings
 * from a template. Read loads the row and the current links. Update compares the stored row with
 * the edited properties, sends retry-count and end-point changes first, rewrites the row, and then
 * unlinks devices that were dropped and links devices that were added. It then rewrites the
 * association rows and sends a configuration update when the time zone changed. ConvertDevice
 * moves a lock between paired linked and unlinked namespaces by rewriting its Node, group-filter,
 * building and template records, and LinkDevices, UnlinkDevices and Delete all rely on it.
 */
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ChangeNotification;
using TelmeVan.Access.Common.GatewayManagement;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Access.Common.Services;
using TelmeVan.Sydero.Gateway;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Data.SqlTypes;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Windows.Forms;

namespace TelmeVan.AccessUI
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    /// <summary>
    /// Gateway class
    /// </summary>
    // ReSharper disable once InconsistentNaming
    public class Gateway : AccessBO
    {
        #region Class Constants

        /// <summary>
        /// Default Port (Secure)
        /// </summary>
        public const int DefaultPort = 443;

        #endregion Class constants

        #region Data Members

        /// <summary>
        /// New entry mode Now moved to UI, since we are not creating gateway object on database
        /// until the OK button is clicked. In new entry mode, all property changes are updated
        /// after the OK button is clicked. Since we don't have the object instantiated in new entry mode,
        /// through some of the property changes, update property could not be called. And this is sloppy.
        /// Permission on key devices if user check on the permission forms, what user chooses prior to the
        /// OK button is ignored. All of these causing issues with edit after new entry.
        /// So: Use a flag to set the update call into non update mode in editmode property set, so that subsequent
        /// usage of edit mode set would not cause database call update being made. This is good because new entry
        /// mode in any event does not actually call update. Possibility of a user trying to edit on a non update existing
        /// entry does not exist.
        /// </summary>
        private bool _isEditMode = true;

        /// <summary>
        /// Access Bo collection
        /// </summary>
        private List<IAccessBOBase> _accessBoBaseCollection;

        /// <summary>
        /// BLE Lock collection
        /// </summary>
        private BleLockCollection _bleLockCollection;

        #endregion Data Members

        #region Properties

        /// <summary>
        /// Tz region
        /// </summary>
        public string TimeZoneRegionId { get; set; }

        /// <summary>
        /// Ip mode
        /// </summary>
        public IpConfigurationMode IpMode { get; set; }

        /// <summary>
        /// Static Ip address
        /// </summary>
        public IPAddress IpAddress { get; set; }

        /// <summary>
        /// Static port
        /// </summary>
        public int Port { get; set; }

        /// <summary>
        /// Static subnet mask
        /// </summary>
        public IPAddress SubnetMask { get; set; }

        /// <summary>
        /// Static default gateway
        /// </summary>
        public IPAddress DefaultGateway { get; set; }

        /// <summary>
        /// Update firmware
        /// </summary>
        public bool UpdateFirmware { get; set; }

        /// <summary>
        /// Details json
        /// </summary>
        public string DetailsJson { get; set; }

        /// <summary>
        /// Details json time
        /// </summary>
        public DateTime DetailsJsonTime { get; set; }

        /// <summary>
        /// GW serial number
        /// </summary>
        public string SerialNumber { get; set; }

        /// <summary>
        /// Circuit breaker threshold for timeout lock offline
        /// </summary>
        public short RetryCount { get; set; }

        /// <summary>
        /// Stored as NdeGateway.IsPolling; Update compares it with the stored value and, only when
        /// they differ, calls SetPollingAndGenerateTransaction after the row is saved.
        /// </summary>
        public bool EnablePolling { get; set; }

        /// <summary>
        /// Does the gateway belong to the FD-Red product line
        /// </summary>
        public bool IsFdred { get; set; }

        /// <summary>
        /// Data members for tracking device link/associations
        /// </summary>
        public List<EngageDeviceInfo> PreviousLinkedDevices { get; set; }
        /// <summary>
        /// Read fills this from NdeGatewayAssociations; Update treats PreviousLinkedDevices as the
        /// old set and this as the new one, matching entries by AcrId, and afterwards replaces the
        /// gateway's association rows with exactly this list. Within this class,
        /// PreviousLinkedDevices is assigned only by UnlinkAllCurrentDevices.
        /// </summary>
        public List<EngageDeviceInfo> CurrentLinkedDevices { get; set; }

        /// <summary>
        /// End point address (ip:port)
        /// </summary>
        public string EndPointAddress
        {
            get { return string.Format("{0}:{1}", IpAddress, Port); }
        }
        #endregion Properties

        #region Constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public Gateway(int id) : base(id)
        {
            // Loads the base node and then the gateway row and its current device links.
            this.Read();
        }
        /// <summary>
        /// Constructor
        /// </summary>
        public Gateway(int id, object parent) : base(id, parent)
        {
            // Defaults come first so that Create, which copies UpdateFirmware, TimeZoneRegionId
            // and IpMode into the new row, sees them if a record ends up being created.
            this.IntializeDefaultValues();
            this.ReadCreateIfAbsent();
            // Only this constructor builds the child list and the BleLockCollection; objects made
            // by the other constructors leave _bleLockCollection null until
            // GetOnlineDoorCollection creates it.
            ChildrenInit();
            // Runs last so that settings from a template gateway, when TemplateObj has a Node_ID,
            // overwrite the hard-coded defaults.
            this.SetDefault();
        }
        /// <summary>
        /// Constructor
        /// </summary>
        public Gateway(LinkNode linkNode) : base(linkNode)
        {
            // Same loading path as the id-only constructor: base node, then gateway row and links.
            this.Read();
        }
        #endregion Constructors

        #region Properties

        /// <summary>
        /// MenuMask
        /// </summary>
        public override int MenuMask { get { return 6; } }
        #endregion Properties

        #region Methods

        /// <summary>
        /// Create
        /// </summary>
        public override void Create()
        {
            try
            {
                // Makes the next GetPropertiesDialog open in non-edit mode; GetPropertiesDialog
                // sets the flag back to true, so the effect lasts for one dialog only.
                _isEditMode = false;
                using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {

                    // The new row gets only the id, firmware flag, time zone, IP mode and polling
                    // on; address, subnet mask, default gateway and retry count stay unset until a
                    // later Update writes them.
                    dataContext.NdeGateways.InsertOnSubmit(new NdeGateway
                    {
                        Gateway_ID = this.Node_ID,
                        UpdateFirmware = this.UpdateFirmware,
                        TimeZoneRegionId = this.TimeZoneRegionId,
                        IpMode = (short)this.IpMode,
                        IsPolling = true
                    });

                    // Commits the gateway row before the base node is created and linked below.
                    dataContext.SubmitChanges();
                }

                //Node Name. Collection name is a Name space AC name like HardwareGateways
                Name = ((AccessBOCollection)Parent).ChildName + "(ID: " + this.Node_ID + ")";
                //Node Description. Actual Node type name like "Gateway".
                Description = Constant.Description + Name;
                // Matches IsPolling = true in the inserted row, so the first Update does not treat
                // polling as changed and does not send a polling transaction.
                EnablePolling = true;
                // Called after Name and Description are set, so the base record is created with
                // them.
                base.Create();

                // Hangs the new gateway under the parent collection's link in the HardwareGateway
                // tree; a Parent that is not an AccessBOCollection throws here and ends up in the
                // general catch.
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.HardwareGateway, true);
            }
            catch (CreateDataException ex)
            {
                // The typed exception goes straight to the handler and is rethrown only when
                // Handle returns true; otherwise Create returns normally.
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            catch (Exception ex)
            {
                // Any other failure is traced, wrapped in a CreateDataException and rethrown only
                // if the handler asks for it.
                Trace.WriteLine(Constant.LabelSource + ex.Source + ", " + Constant.LabelDescription + ex.Message);
                var dataEx = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataEx)) throw dataEx;
            }
        }

        /// <summary>
        /// Read
        /// </summary>
        public sealed override void Read()
        {
            try
            {
                // The base read runs first because Node_ID, used in the query below, comes from
                // it.
                base.Read();

                using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // When no gateway row exists, the properties keep whatever values they already
                    // had, such as the constructor defaults.
                    var nDeGateway = dataContext.NdeGateways.FirstOrDefault(s => s.Gateway_ID == Node_ID);
                    if (nDeGateway != null)
                    {
                        TimeZoneRegionId = nDeGateway.TimeZoneRegionId;
                        UpdateFirmware = nDeGateway.UpdateFirmware;

                        // An empty stored DetailsJson leaves the in-memory value and time as they
                        // were; a null stored time becomes SqlDateTime.MinValue.
                        if (!string.IsNullOrEmpty(nDeGateway.DetailsJson))
                        {
                            this.DetailsJson = nDeGateway.DetailsJson;
                            this.DetailsJsonTime = nDeGateway.DetailsJsonTime ?? SqlDateTime.MinValue.Value;
                        }
                        // A null serial number is normalised to an empty string so callers can use
                        // it without a null check.
                        this.SerialNumber = nDeGateway.SerialNumber ?? string.Empty;

                        this.RetryCount = nDeGateway.RetryCount;
                        this.EnablePolling = nDeGateway.IsPolling;

                        this.IpMode = (IpConfigurationMode)nDeGateway.IpMode;

                        var endPoint = NetworkHelper.ParseDeviceEndPoint(nDeGateway.IpAddress);
                        IpAddress = endPoint.IpAddress;
                        Port = (endPoint.Port != -1) ? endPoint.Port : DefaultPort;

                        IPAddress subnetMask;
                        // A null or unparsable subnet mask becomes null rather than throwing; the
                        // default gateway below follows the same rule.
                        SubnetMask = IPAddress.TryParse(nDeGateway.SubnetMask, out subnetMask) ? subnetMask : null;

                        IPAddress defaultGateway;
                        DefaultGateway = IPAddress.TryParse(nDeGateway.DefaultGateway, out defaultGateway) ? defaultGateway : null;

                        dataContext.SubmitChanges();
                    }
                }

                // Get the current device gateway association
                ReadCurrentLinkedDeviceAssociationsInDb();
            }
            catch (ReadDataException ex)
            {
                // Read failures follow the same handling as in Create: a ReadDataException passes
                // to the handler as is, and anything else is traced and wrapped first.
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var dataEx = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataEx)) throw dataEx;
            }
        }

        private bool IsIpConfigurationChangedByUser(NdeGateway gatewayCurrentSettings, string newEndPointAddress)
        {
            return !string.Equals(gatewayCurrentSettings.IpAddress, newEndPointAddress, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Builds the configuration sent to the gateway when its time zone changes; it returns null
        /// when there is no row, no DetailsJson or no gatewayDeviceInfo.gatewayParameters, and
        /// Update then sends nothing.
        /// </summary>
        private GatewayDeviceConfig BuildGatewayConfigurationObject(NdeGateway gateway)
        {
            if (gateway == null || string.IsNullOrEmpty(gateway.DetailsJson)) return null;

            // Parsed as a dynamic JSON object, so the parameter names used below must match the
            // JSON member names exactly.
            dynamic gwDetail = JsonConvert.DeserializeObject(gateway.DetailsJson);

            // Check that the gateway parameters exist
            if (gwDetail == null || gwDetail.gatewayDeviceInfo == null || gwDetail.gatewayDeviceInfo.gatewayParameters == null) return null;

            // Process the gateway time
            var currentUtcTime = DateTime.UtcNow;
            // The id is a Windows time zone id such as the default "Eastern Standard Time"; an
            // unknown id throws TimeZoneNotFoundException, which reaches Update's general catch.
            var timeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById(gateway.TimeZoneRegionId);
            var convertedTime = TimeZoneInfo.ConvertTimeFromUtc(currentUtcTime, timeZoneInfo);
            // The clock value is the current time in the gateway's zone as 14 digits, year through
            // second.
            var rtcTime = convertedTime.ToString("yyyyMMddHHmmss");
            if (string.IsNullOrEmpty(rtcTime)) return null;

            // Construct the GatewayDeviceConfig object
            var gwConfig = new GatewayDeviceConfig
            {
                GatewayConfig = new GatewayConfig
                {
                    GenGatewayConfig = new GenGatewayConfig
                    {
                        DeviceName = gwDetail.gatewayDeviceInfo.gatewayParameters.deviceName,
                        RtcTime = rtcTime,
                        DstEnable = gwDetail.gatewayDeviceInfo.gatewayParameters.DstEnable,
                        DstStart = gwDetail.gatewayDeviceInfo.gatewayParameters.DstStart,
                        DstEnd = gwDetail.gatewayDeviceInfo.gatewayParameters.DstEnd,
                        Fwurl = gwDetail.gatewayDeviceInfo.gatewayParameters.Fwurl,
                        FwDwnldTm = gwDetail.gatewayDeviceInfo.gatewayParameters.FwDwnldTm,
                        FwImplTm = gwDetail.gatewayDeviceInfo.gatewayParameters.FwImplTm,
                        HostProtocol = gwDetail.gatewayDeviceInfo.gatewayParameters.HostProtocol,
                        SshEnable = gwDetail.gatewayDeviceInfo.gatewayParameters.SshEnable
                    }
                }
            };

            // Only the general gateway section is filled; every value except RtcTime is copied
            // unchanged from the stored details JSON.
            return gwConfig;
        }

        /// <summary>
        /// Update
        /// </summary>
        public override void Update()
        {
            // Declared outside the data context so the configuration can be sent after the row is
            // saved and the device links are processed.
            GatewayDeviceConfig gatewayConfigurationObject = null;

            try
            {
                // Recorded before the row is overwritten, because after the assignments below the
                // stored and new values no longer differ.
                var enablePollingChanged = false;

                using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The stored row supplies the old values that the checks below compare with
                    // the edited properties.
                    var nDeGateway = dataContext.NdeGateways.FirstOrDefault(s => s.Gateway_ID == Node_ID);

                    //Node may not exist
                    if (nDeGateway != null)
                    {
                        // The new retry count is sent to the service under the stored, old
                        // address, because any end-point change is sent only after this.
                        if (nDeGateway.RetryCount != RetryCount)
                        {
                            SetGatewayFailedRequestRetryCount(nDeGateway.IpAddress, RetryCount);
                        }

                        if (nDeGateway.IsPolling != EnablePolling)
                        {
                            enablePollingChanged = true;
                        }

                        // The old address is taken from the row before it is overwritten further
                        // down, so the service can move its record from the old end point to the
                        // new one.
                        if (IsIpConfigurationChangedByUser(nDeGateway, this.EndPointAddress))
                        {
                            ChangeGatewayEndPointAddress(nDeGateway.IpAddress, this.EndPointAddress);
                        }

                        // Detected before the row's time zone is replaced, and compared without
                        // regard to case.
                        var gwDeviceTimeZoneChanged = !string.Equals(nDeGateway.TimeZoneRegionId, TimeZoneRegionId, StringComparison.OrdinalIgnoreCase);

                        nDeGateway.TimeZoneRegionId = TimeZoneRegionId;
                        nDeGateway.UpdateFirmware = UpdateFirmware;
                        nDeGateway.DetailsJson = DetailsJson;
                        // Values earlier than SqlDateTime.MinValue, such as an unset DateTime, are
                        // raised to that minimum, the earliest value a SQL datetime can hold.
                        nDeGateway.DetailsJsonTime = (DetailsJsonTime < SqlDateTime.MinValue.Value) ? SqlDateTime.MinValue.Value : DetailsJsonTime;
                        nDeGateway.SerialNumber = SerialNumber;
                        nDeGateway.RetryCount = RetryCount;
                        nDeGateway.IsPolling = EnablePolling;
                        nDeGateway.IpMode = (short)this.IpMode;
                        // The row stores the combined "ip:port" string, which Read later splits
                        // again.
                        nDeGateway.IpAddress = EndPointAddress;
                        // A null subnet mask or default gateway is stored as null.
                        nDeGateway.SubnetMask = this.SubnetMask?.ToString();
                        nDeGateway.DefaultGateway = this.DefaultGateway?.ToString();


                        //Send time zone update command to gateway, if the time zone has changed
                        if (gwDeviceTimeZoneChanged)
                        {
                            // Built from the row after the assignments above, so it carries the
                            // new time zone and the current details JSON.
                            gatewayConfigurationObject = BuildGatewayConfigurationObject(nDeGateway);
                        }

                        // The row is committed before any polling, link or configuration command
                        // is sent.
                        dataContext.SubmitChanges();
                    }
                }

                // Send the CommandBatch of the gateway if it has been changed in the GUI
                if (enablePollingChanged)
                {
                    // Sent only after the new IsPolling value is saved.
                    SetPollingAndGenerateTransaction();
                }

                // Dropped devices are unlinked before new ones are linked; LinkDevices then writes
                // new AcrId and NamespaceId values into CurrentLinkedDevices, so the association
                // rows written next use the converted ids.
                UnlinkDevices();
                LinkDevices();
                UpdateLinkedDeviceAssociationsInDb();

                //Send time zone update command to gateway, if the time zone has changed
                if (gatewayConfigurationObject != null)
                {
                    // Sent last, to the current end point, after any address change has already
                    // been passed to the service.
                    SendGatewayConfigUpdateCommand(this.EndPointAddress, gatewayConfigurationObject);
                }

                // The base update runs only when every step above succeeded.
                base.Update();
            }
            catch (UpdateDataException ex)
            {
                // Update failures follow the same pattern: typed exceptions pass through to the
                // handler, and others are traced and wrapped.
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var dataEx = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataEx)) throw dataEx;
            }
        }

        /// <summary>
        /// Tells the service to enable or disable polling for this end point, then records a
        /// user-action transaction for this node with code 8 when polling is enabled and 7 when it
        /// is disabled.
        /// </summary>
        private void SetPollingAndGenerateTransaction()
        {
            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                service.Value.SetGatewayPollingEnabled(this.EndPointAddress, this.EnablePolling);
            }
            SendUserActionTransaction(
                -1,
                Node_ID,
                this.EnablePolling ? (short)8 : (short)7,
                MercurySCPTransSrcType.GatewayGeneral,
                null,
                string.Empty,
                null,
                -1);
        }

        /// <summary>
        /// Delete
        /// </summary>
        public override void Delete()
        {
            // Devices are unlinked first, which sends unlink commands and moves them to their
            // unlinked namespaces, before the credential record and the database rows are removed.
            try
            {
                this.UnlinkAllCurrentDevices();
                // The result is not checked; with a null IpAddress no service call is made.
                DeleteGatewayAuthentication(this.IpAddress, this.Port);

                using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Removes the gateway row and any Node in the OnlineDoorCollection namespace
                    // that has the same Node_ID, in a single submit.
                    dataContext.NdeGateways.DeleteAllOnSubmit
                        (dataContext.NdeGateways.Where(s => s.Gateway_ID == Node_ID));
                    dataContext.Nodes.DeleteAllOnSubmit
                        (dataContext.Nodes.Where(s => s.NameSpace_ID == NameSpaceIdEnum.OnlineDoorCollection && s.Node_ID == Node_ID));
                    dataContext.SubmitChanges();
                }
                base.Delete();
            }
            catch (DeleteDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var dataEx = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataEx)) throw dataEx;
            }
        }

        /// <summary>
        /// The credential record is keyed by the same "ip:port" form as EndPointAddress; a null
        /// address returns false without contacting the service.
        /// </summary>
        private static bool DeleteGatewayAuthentication(IPAddress ipAddress, int port)
        {
            if (ipAddress == null) return false;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.DeleteGatewayCredentialRecord($"{ipAddress}:{port}");
            }
        }

        /// <summary>
        /// Swaps a lock between paired namespaces and returns the new namespace id: 182 and 183
        /// swap, with 170 also going to 182, and so do 184 and 185, 186 and 187, 210 and 211, and
        /// 212 and 213. Targets 182, 184, 186, 210 and 212 use the Linked UI types and the others
        /// the Unlinked ones. Any other id returns -1 without touching the database.
        /// </summary>
        public static short ConvertDevice(short deviceNodeId, short deviceNamespaceId, short gatewayNodeId)
        {
            short newNamespaceId;
            string newUiId;
            switch (deviceNamespaceId)
            {
                case 170:
                case 183:
                    newNamespaceId = 182;
                    newUiId = typeof(LinkedEngageLockNde).ToString();
                    break;
                case 182:
                    newNamespaceId = 183;
                    newUiId = typeof(UnlinkedEngageLockNde).ToString();
                    break;
                case 184:
                    newNamespaceId = 185;
                    newUiId = typeof(UnlinkedEngageLockSc).ToString();
                    break;
                case 186:
                    newNamespaceId = 187;
                    newUiId = typeof(UnlinkedEngageLockLe).ToString();
                    break;
                case 185:
                    newNamespaceId = 184;
                    newUiId = typeof(LinkedEngageLockSc).ToString();
                    break;
                case 187:
                    newNamespaceId = 186;
                    newUiId = typeof(LinkedEngageLockLe).ToString();
                    break;
                case 210:
                    newNamespaceId = 211;
                    newUiId = typeof(UnlinkedEngageLockRmru).ToString();
                    break;
                case 211:
                    newNamespaceId = 210;
                    newUiId = typeof(LinkedEngageLockRmru).ToString();
                    break;
                case 212:
                    newNamespaceId = 213;
                    newUiId = typeof(UnlinkedEngageLockCte).ToString();
                    break;
                case 213:
                    newNamespaceId = 212;
                    newUiId = typeof(LinkedEngageLockCte).ToString();
                    break;
                default:
                    return -1;
            }

            // Each block below submits separately, so the steps completed before a failure stay
            // committed.
            try
            {
                // Move all references to the new namespace
                using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Update the device node
                    var currentDeviceNode = dataContext.Nodes.FirstOrDefault(s =>
                        s.NameSpace_ID == deviceNamespaceId &&
                        s.Node_ID == deviceNodeId);

                    // When no Node exists in the old namespace, the Node step is skipped but the
                    // group filter, building and template steps still run.
                    if (currentDeviceNode != null)
                    {
                        // Replace the Node record by a copy that carries the new namespace
                        var newHardwareNode = new Node
                        {
                            NameSpace_ID = newNamespaceId,
                            UI_ID = newUiId,
                            Parent_UI_ID = newNamespaceId == 182 || newNamespaceId == 184 ||
                                           newNamespaceId == 186 || newNamespaceId == 210 ||
                                           newNamespaceId == 212
                                ? typeof(BleLockCollection).ToString()
                                : currentDeviceNode.Parent_UI_ID,
                            Parent_Node_ID = newNamespaceId == 182 || newNamespaceId == 184 ||
                                             newNamespaceId == 186 || newNamespaceId == 210 ||
                                             newNamespaceId == 212
                                ? gatewayNodeId
                                : currentDeviceNode.Parent_Node_ID,
                            Node_ID = currentDeviceNode.Node_ID,
                            Name = currentDeviceNode.Name,
                            Parent_NameSpace_ID = currentDeviceNode.Parent_NameSpace_ID,
                            CreatedTimeStamp = currentDeviceNode.CreatedTimeStamp,
                            Description = currentDeviceNode.Description,
                            Expanded = currentDeviceNode.Expanded,
                            IsSystemGenerated = currentDeviceNode.IsSystemGenerated,
                            Modified_TimeStamp = currentDeviceNode.Modified_TimeStamp,
                            SubType_ID = currentDeviceNode.SubType_ID
                        };

                        // The namespace is changed by deleting the row and inserting a copy with
                        // the new NameSpace_ID, UI_ID and parent. For a linked target, for example
                        // 185 to 184, the parent becomes a BleLockCollection under gatewayNodeId;
                        // for an unlinked target the old parent is kept.
                        dataContext.Nodes.DeleteOnSubmit(currentDeviceNode);
                        dataContext.Nodes.InsertOnSubmit(newHardwareNode);
                        dataContext.SubmitChanges();
                    }

                    // Update the Group filter
                    var groupFilters = dataContext.GroupFilterHardwares.Where(s =>
                        s.NameSpace_ID == deviceNamespaceId &&
                        s.Database_ID == deviceNodeId);

                    // Group permission rows are moved to the new namespace with every allow and
                    // deny flag copied, so permissions survive the conversion.
                    if (groupFilters.Any())
                    {
                        var groupFilterList = new List<GroupFilterHardware>();

                        foreach (var groupFilter in groupFilters)
                        {
                            groupFilterList.Add(new GroupFilterHardware
                            {
                                NameSpace_ID = newNamespaceId,
                                Database_ID = groupFilter.Database_ID,
                                Group_ID = groupFilter.Group_ID,
                                IsInherited = groupFilter.IsInherited,
                                AddPermissionAllow = groupFilter.AddPermissionAllow,
                                AddPermissionDeny = groupFilter.AddPermissionDeny,
                                DeletePermissionAllow = groupFilter.DeletePermissionAllow,
                                DeletePermissionDeny = groupFilter.DeletePermissionDeny,
                                ViewActionsPermissionAllow = groupFilter.ViewActionsPermissionAllow,
                                ViewActionsPermissionDeny = groupFilter.ViewActionsPermissionDeny,
                                ViewPermissionAllow = groupFilter.ViewPermissionAllow,
                                ViewPermissionDeny = groupFilter.ViewPermissionDeny
                            });
                        }

                        // The old filter rows are deleted and the copies inserted in one submit.
                        dataContext.GroupFilterHardwares.DeleteAllOnSubmit(groupFilters);
                        dataContext.GroupFilterHardwares.InsertAllOnSubmit(groupFilterList);
                        dataContext.SubmitChanges();
                    }

                    // Delete building members
                    var buildingMembers = dataContext.BuildingMembers.Where(bm => bm.Namespace_Id == deviceNamespaceId &&
                                                                                  bm.Node_Id == deviceNodeId);

                    // Building memberships are deleted rather than moved to the new namespace.
                    if (buildingMembers.Any())
                    {
                        dataContext.BuildingMembers.DeleteAllOnSubmit(buildingMembers);
                        dataContext.SubmitChanges();
                    }

                    // Clear the hardware template node if the device is used by a template
                    var hardwareTemplate = dataContext.HardwareTemplates.FirstOrDefault(s =>
                        s.NameSpace_ID == deviceNamespaceId &&
                        s.Node_ID == deviceNodeId);

                    // A hardware template that points to this device loses its node reference
                    // instead of being moved.
                    if (hardwareTemplate != null)
                    {
                        hardwareTemplate.Node_ID = null;
                        dataContext.SubmitChanges();
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure is wrapped as a DeleteDataException; if the handler does not rethrow,
                // the new namespace id is still returned.
                var dataEx = new DeleteDataException("Failed to update the database records.", ex);
                if (AppContext.One.ExHandler.Handle(dataEx)) throw dataEx;
            }
            return newNamespaceId;
        }
        /// <summary>
        /// Updates the hardware name and time zone of a device and notifies the change.
        /// </summary>
        private static void UpdateDeviceInfo(short namespaceId, short nodeId, string hardwareName, string timeZoneregionId)
        {
            // The reader is found by ACR_ID alone; namespaceId is used only for the change
            // notification.
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var accessControlReader = dataContext.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == nodeId);

                if (accessControlReader != null)
                {
                    // An empty or null name keeps the stored HardwareName, while the time zone is
                    // always overwritten.
                    if (!string.IsNullOrEmpty(hardwareName))
                    {
                        accessControlReader.HardwareName = hardwareName;
                    }
                    accessControlReader.TimeZoneRegionId = timeZoneregionId;
                    dataContext.SubmitChanges();

                    //Notify change
                    using (var service = ChangeNotificationServiceClientFactory.One.CheckoutService())
                    {
                        // A notification is sent only when a reader row was found and saved.
                        service.Value.SendNodeUpdate(ChangeType.Modification, namespaceId, nodeId);
                    }
                }
            }
        }

        /// <summary>
        /// Get properties dialog.
        /// </summary>
        /// <returns>PropertiesBase</returns>
        public override PropertiesBase GetPropertiesDialog()
        {
            // Passes the current mode, which is false only right after Create, and then resets it
            // so later dialogs open in edit mode.
            var propDialog = new GatewayProperties(this, _isEditMode);

            _isEditMode = true;

            return propDialog;
        }

        /// <summary>
        /// Get deviceScan dialog.
        /// </summary>
        /// <returns>PropertiesBase</returns>
        public PropertiesBase GetDeviceScanDialog()
        {
            // Opens the properties dialog with both flags set to true and leaves _isEditMode
            // unchanged.
            var propDialog = new GatewayProperties(this, true, true);

            return propDialog;
        }

        /// <summary>
        /// DeleteDialog
        /// </summary>
        public override DeleteDialogResult DeleteDialog()
        {
            // There are two paths: when the form lists related items, the user confirms there and
            // Delete runs on OK; otherwise linked devices trigger a yes/no prompt before the base
            // deletion dialog.
            var result = new DeleteDialogResult();
            try
            {
                using (var dlg = new ComponentSingleDeletionForm(this))
                {
                    if (dlg.RelatedItemsView.Rows.Count > 0)
                    {
                        dlg.ShowDialog();

                        result = dlg.DeleteDialogResult;
                        if (result.Result == DialogResult.OK)
                        {
                            Delete();
                        }
                    }
                    else
                    {
                        // When devices are linked, the user must agree to unlinking; Delete begins
                        // with UnlinkAllCurrentDevices, which does the unlinking.
                        int numOfLinks = this.CurrentLinkedDevices.Count;
                        if (numOfLinks > 0)
                        {
                            // Picks the singular or plural message, and "\n\n" fills the second
                            // placeholder with a blank line before the question.
                            var message = (numOfLinks == 1) ?
                                string.Format(ResUI.Gateway_DeleteDialog_There_is__0__door_linked_to_this_Gateway__You_must_unlink_this_door_before_the_Gateway_can_be_deleted___1_Do_you_want_to_unlink_now_, numOfLinks, "\n\n") :
                                string.Format(ResUI.Gateway_DeleteDialog_There_are__0__doors_linked_to_this_Gateway__You_must_unlink_these_doors_before_the_Gateway_can_be_deleted___1_Do_you_want_to_unlink_now_, numOfLinks, "\n\n");
                            var ans = MessageBox.Show(message,
                                Resources.Gateway_Links,
                                MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                            if (ans != DialogResult.Yes)
                            {
                                // Answering No returns Cancel without showing the base deletion
                                // dialog.
                                result.Result = DialogResult.Cancel;
                                return result;
                            }
                        }

                        result = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            catch (Exception ex)
            {
                // Failures other than IDDataException are wrapped, and the result built so far is
                // returned if the handler does not rethrow.
                var dataEx = new DeleteDataException("Failed to delete the database records.", ex);
                if (AppContext.One.ExHandler.Handle(dataEx)) throw dataEx;
            }
            return result;
        }

        /// <summary>
        /// Determines if the current user has permission to perform the action indicated by the
        /// passed in argument.
        /// </summary>
        /// <param name="permissionType">AccessPermissionType value being checked.</param>
        /// <returns>True if the user has permission, False otherwise.</returns>
        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            // Starting from true and AND-ing makes the result exactly the helper's answer for this
            // node.
            var result = true;
            result &= SecurityPermissionHelper.UserHasComponentPermissionForGateway(_nodeId, permissionType);
            return result;
        }

        public override void SetDefault()
        {
            // Copies IP mode, subnet mask, default gateway, port, retry count and time zone from
            // the template gateway's row; the template's IP address itself is not copied.
            if (TemplateObj == null || !TemplateObj.Node_ID.HasValue) return;

            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var nDeGateway = dataContext.NdeGateways.FirstOrDefault(s => s.Gateway_ID == TemplateObj.Node_ID);

                if (nDeGateway == null) return;

                IpMode = (IpConfigurationMode)nDeGateway.IpMode;

                IPAddress subnetMask;
                SubnetMask = IPAddress.TryParse(nDeGateway.SubnetMask, out subnetMask) ? subnetMask : null;

                IPAddress defaultGateway;
                DefaultGateway = IPAddress.TryParse(nDeGateway.DefaultGateway, out defaultGateway) ? defaultGateway : null;

                var endPoint = NetworkHelper.ParseDeviceEndPoint(nDeGateway.IpAddress);
                // Only the port is taken from the template's stored end point, defaulting to 443
                // when none is stored.
                Port = (endPoint.Port != -1) ? endPoint.Port : DefaultPort;

                RetryCount = nDeGateway.RetryCount;
                TimeZoneRegionId = nDeGateway.TimeZoneRegionId;
            }
        }
        #endregion Methods

        #region Private methods

        /// <summary>
        /// Children init
        /// </summary>
        private void ChildrenInit()
        {
            // Gives the gateway its single child collection of BLE locks; GetOnlineDoorCollection
            // uses this instance when the tree link has none.
            _accessBoBaseCollection = new List<IAccessBOBase>();
            _bleLockCollection = new BleLockCollection(this);
            AddChildCollection(_bleLockCollection);
        }

        /// <summary>
        /// Add child collection
        /// </summary>
        /// <param name="accessBoBase"></param>
        private void AddChildCollection(IAccessBOBase accessBoBase)
        {
            // Null collections are ignored.
            if (accessBoBase != null)
            {
                _accessBoBaseCollection.Add(accessBoBase);
            }
        }

        /// <summary>
        /// Initialize default values
        /// </summary>
        private void IntializeDefaultValues()
        {
            // These defaults are applied only by the constructor that takes a parent, before the
            // record is read or created.
            UpdateFirmware = false;
            TimeZoneRegionId = "Eastern Standard Time";
            // Currently, we hard code the value and reside the new gateway in static mode
            IpMode = IpConfigurationMode.Static;
            Port = DefaultPort;
        }
        #endregion Private methods
        /// <summary>
        /// Reads the MaxGatewayLinks system setting; a missing, zero or negative value, or a failed
        /// read, gives 10, so a stored 25 returns 25 and a stored 0 returns 10.
        /// </summary>
        public static int GetGatewayLinkLimit()
        {
            int? maximumNumberOfEngageDevices = null;
            try
            {
                using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    db.ID_SystemLevelSpecificationRead("MaxGatewayLinks", ref maximumNumberOfEngageDevices);
                }
            }
            catch (Exception e)
            {
                // The exception is handed to the handler and never rethrown here, so the method
                // falls back to 10.
                AppContext.One.ExHandler.Handle(e);
            }

            return maximumNumberOfEngageDevices == null || maximumNumberOfEngageDevices <= 0 ? 10 : maximumNumberOfEngageDevices.Value;
        }

        /// <summary>
        /// For each current device not in PreviousLinkedDevices, it queues an add-link command by
        /// serial number, then converts an existing unlinked lock or creates a new lock for entries
        /// with namespace -1; one batch command is sent after the loop.
        /// </summary>
        private void LinkDevices()
        {
            // With no current devices the method returns before sending any batch command.
            if (this.CurrentLinkedDevices == null || !this.CurrentLinkedDevices.Any()) return;

            // Read the serial number of the current gateways
            ReadDeviceSerialNumbers(this.CurrentLinkedDevices);

            // Devices that are already linked, matched by AcrId, only get their hardware name and
            // the gateway's time zone refreshed.
            foreach (var device in this.CurrentLinkedDevices)
            {
                // If it already links to the same gateway, update the device name and continue
                if (this.PreviousLinkedDevices.Any(s => s.AcrId == device.AcrId))
                {
                    UpdateDeviceInfo(device.NamespaceId, device.AcrId, device.HardwareName, this.TimeZoneRegionId);
                    continue;
                }

                // Send device AddLinkAssociation to the gateway
                AddLinkDeviceCommand(this.EndPointAddress, device.SerialNumber);

                // Convert the old namespace type to the new one
                switch (device.NamespaceId)
                {
                    // These namespaces are the ones ConvertDevice maps to a linked counterpart,
                    // for example 183 to 182 or 185 to 184.
                    case 170:
                    case 183:
                    case 185:
                    case 187:
                    case 211:
                    case 213:
                        // The current device is the old one
                        var newDeviceNamespaceId = ConvertDevice(device.AcrId, device.NamespaceId, this.Node_ID);
                        // On success, the entry takes the new namespace so the association row
                        // written later uses it; on -1, the entry is left unchanged.
                        UpdateDeviceInfo(newDeviceNamespaceId, device.AcrId, device.HardwareName, this.TimeZoneRegionId);
                        if (newDeviceNamespaceId != -1)
                        {
                            device.NamespaceId = newDeviceNamespaceId;
                            device.IsOldDevice = true;
                        }
                        break;
                    
                    // A namespace of -1 marks a device with no access-control record yet, so a new
                    // linked lock is created for it.
                    case -1:
                        // Add a new device
                        var engageDevice = AddNewEngageDevice(device.DeviceType);
                        // A null result, from no free id or an unmatched device type, leaves the
                        // entry unchanged, and it is still saved as an association with its old
                        // values.
                        if (engageDevice != null)
                        {
                            // Without a hardware name, the door is named after the gateway and the
                            // new node, for example "GW1 Door 12" for gateway GW1 and node 12.
                            engageDevice.Name = !string.IsNullOrEmpty(device.HardwareName) ? device.HardwareName : (this.Name + " Door " + engageDevice.Node_ID);
                            // Fixed starting values for a newly created lock.
                            engageDevice.StrikeMinimumTime = 10;
                            engageDevice.StrikeMaximumTime = 10;
                            engageDevice.DoorHoldOpenTime = 7;
                            engageDevice.AdaDoorHoldOpenTime = 15;
                            engageDevice.OfflineModeId = 0;
                            engageDevice.BeeperEnabled = true;
                            engageDevice.IsFirstCardUnlock = false;
                            // Card data format 32 is used for the LinkedSchlageControl and
                            // LinkedLELock namespaces and 1 for every other type.
                            engageDevice.CardDataFormatFlag = (engageDevice.NameSpaceID == NameSpaceIdEnum.LinkedSchlageControl || engageDevice.NameSpaceID == NameSpaceIdEnum.LinkedLELock) ? 32 : 1;
                            // The serial number is stored upper-cased as the lock's device id.
                            engageDevice.DeviceId = device.SerialNumber.ToUpper();
                            engageDevice.TimeZoneRegionId = this.TimeZoneRegionId;
                            engageDevice.HardwareName = device.HardwareName ?? string.Empty;
                            engageDevice.SetDefault();

                            // The lock is saved before its ids are copied back into the entry
                            // below.
                            engageDevice.Update();

                            // Writing back the new node and namespace lets
                            // UpdateLinkedDeviceAssociationsInDb store the created lock instead of
                            // the -1 placeholder.
                            device.AcrId = engageDevice.Node_ID;
                            device.NamespaceId = engageDevice.NameSpaceID;
                            device.LinkedGatewayId = this.Node_ID;
                            device.IsOldDevice = false;
                        }
                        break;

                    default:
                        // Other namespaces are skipped; their add-link command has already been
                        // queued above.
                        continue;
                }
            }

            // Send device link batch command to the gateway
            SendLinkDeviceBatchCommand(this.EndPointAddress);
        }

        /// <summary>
        /// Works on the devices present in PreviousLinkedDevices but absent from
        /// CurrentLinkedDevices by AcrId; for example, previous {5, 7} and current {7} affect only
        /// device 5.
        /// </summary>
        private void UnlinkDevices(bool sendCommand = true)
        {
            // With nothing previously linked there is nothing to remove.
            if (this.PreviousLinkedDevices == null || !this.PreviousLinkedDevices.Any()) return;

            // Read the serial number of the current gateways
            ReadDeviceSerialNumbers(this.PreviousLinkedDevices);

            // The filter is evaluated lazily, during the loop, against the current list.
            var filteredDevices = this.PreviousLinkedDevices.Where(s => this.CurrentLinkedDevices.All(t => t.AcrId != s.AcrId));
            foreach (var previousDevice in filteredDevices)
            {
                // The namespace is swapped in the database before the unlink command is sent,
                // whether or not the command is sent.
                var newDeviceNamespaceId = ConvertDevice(previousDevice.AcrId, previousDevice.NamespaceId, this.Node_ID);

                // Send unlink command to the gateway
                if (sendCommand)
                {
                    // Skipped when sendCommand is false, so only the database side changes.
                    SendUnlinkDeviceCommand(this.EndPointAddress, previousDevice.SerialNumber);
                }

                // Keeps the entry in step with the converted record; on -1 the old namespace
                // stays.
                if (newDeviceNamespaceId != -1)
                {
                    previousDevice.NamespaceId = newDeviceNamespaceId;
                }
            }
        }

        /// <summary>
        /// Moving every current device into PreviousLinkedDevices and emptying CurrentLinkedDevices
        /// makes UnlinkDevices treat all of them as removed; the association rewrite then leaves no
        /// rows for this gateway.
        /// </summary>
        public void UnlinkAllCurrentDevices(bool sendCommand = true)
        {
            this.PreviousLinkedDevices = this.CurrentLinkedDevices;
            this.CurrentLinkedDevices = new List<EngageDeviceInfo>();
            UnlinkDevices(sendCommand);
            UpdateLinkedDeviceAssociationsInDb();
        }

        /// <summary>
        /// Runs one link association right away, unlike AddLinkDeviceCommand, which only queues
        /// one; a null address or empty device id returns false without a call.
        /// </summary>
        public static bool SendLinkDeviceCommand(string ipAddress, string deviceId)
        {
            if (ipAddress == null || string.IsNullOrEmpty(deviceId)) return false;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.ExecuteEdgeDeviceLinkAssociationCommand(ipAddress, deviceId);
            }
        }

        /// <summary>
        /// Adds a link association to the gateway's pending batch; SendLinkDeviceBatchCommand
        /// executes the batch later.
        /// </summary>
        public static bool AddLinkDeviceCommand(string ipAddress, string deviceId)
        {
            if (ipAddress == null || string.IsNullOrEmpty(deviceId)) return false;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.AddEdgeDeviceLinkAssociationCommandToBatch(ipAddress, deviceId);
            }
        }

        /// <summary>
        /// Executes the batch queued by AddLinkDeviceCommand for this end point.
        /// </summary>
        public static bool SendLinkDeviceBatchCommand(string ipAddress)
        {
            if (ipAddress == null) return false;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.ExecuteEdgeDeviceLinkAssociationBatchCommand(ipAddress);
            }
        }

        /// <summary>
        /// Sends one disassociation immediately; like the other wrappers, it checks out a service
        /// client and disposes of it at the end of the using block.
        /// </summary>
        public static bool SendUnlinkDeviceCommand(string ipAddress, string deviceId)
        {
            if (ipAddress == null || string.IsNullOrEmpty(deviceId)) return false;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.ExecuteEdgeDeviceLinkDisassociationCommand(ipAddress, deviceId);
            }
        }

        /// <summary>
        /// Returns false without a call when the config is null, as it is when
        /// BuildGatewayConfigurationObject found no details.
        /// </summary>
        public static bool SendGatewayConfigUpdateCommand(string ipAddress, GatewayDeviceConfig newGatewayConfig)
        {
            if (ipAddress == null || newGatewayConfig == null) return false;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.ExecuteGatewayConfigUpdateCommand(ipAddress, newGatewayConfig);
            }
        }

        /// <summary>
        /// Tells the service to move its state for the gateway from the old "ip:port" to the new
        /// one.
        /// </summary>
        public static bool ChangeGatewayEndPointAddress(string oldEndPointAddress, string newEndPointAddress)
        {
            if (oldEndPointAddress == null || newEndPointAddress == null) return false;
            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.ChangeGatewayEndPointAddress(oldEndPointAddress, newEndPointAddress);
            }
        }

        /// <summary>
        /// Lets callers check whether a batch sent with SendLinkDeviceBatchCommand has completed; a
        /// null address reads as not finished.
        /// </summary>
        public static bool IsLinkCommandBatchFinished(string ipAddress)
        {
            if (ipAddress == null) return false;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.IsLinkCommandBatchFinished(ipAddress);
            }
        }

        /// <summary>
        /// Returns null for a null address, otherwise a list built from the service's result.
        /// </summary>
        public static List<string> GetUnsuccessfulLinkRequestDeviceIdList(string ipAddress)
        {
            if (ipAddress == null) return null;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.GetUnsuccessfulLinkRequestDeviceIdList(ipAddress).ToList();
            }
        }

        /// <summary>
        /// Passes the circuit-breaker threshold to the service for this end point.
        /// </summary>
        public static bool SetGatewayFailedRequestRetryCount(string ipAddress, short retryCount)
        {
            if (ipAddress == null) return false;

            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return service.Value.SetGatewayFailedRequestRetryCount(ipAddress, retryCount);
            }
        }

        /// <summary>
        /// Entries get only the gateway id, node id and namespace; serial numbers and hardware
        /// names stay unset until ReadDeviceSerialNumbers or the UI fills them.
        /// </summary>
        private void ReadCurrentLinkedDeviceAssociationsInDb()
        {
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                this.CurrentLinkedDevices = dataContext.NdeGatewayAssociations
                    .Where(s => s.Gateway_ID == this.Node_ID)
                    .Select(s => new EngageDeviceInfo
                    {
                        LinkedGatewayId = this.Node_ID,
                        AcrId = s.Device_Node_ID,
                        NamespaceId = s.Device_NameSpace_ID
                    })
                    .ToList();
            }
        }

        /// <summary>
        /// Fills serial numbers from AccessControlReader.LockIdentifier by matching ACR_ID to
        /// AcrId; devices without a match keep their current value.
        /// </summary>
        private void ReadDeviceSerialNumbers(List<EngageDeviceInfo> devices)
        {
            // Skips the query for a null list and when every device already has a serial number;
            // an empty list also returns here, since All is true for it.
            if (devices == null || devices.All(s => !string.IsNullOrEmpty(s.SerialNumber))) return;

            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Loads every reader with a lock identifier once and matches in memory rather than
                // querying per device.
                var deviceSerialNumbers = dataContext.AccessControlReaders.Where(s => s.LockIdentifier != null)
                    .Select(s => new { s.ACR_ID, s.LockIdentifier })
                    .ToList();

                foreach (var device in devices)
                {
                    var serialNumberEntry = deviceSerialNumbers.FirstOrDefault(s => s.ACR_ID == device.AcrId);
                    if (serialNumberEntry != null)
                    {
                        device.SerialNumber = serialNumberEntry.LockIdentifier;
                    }
                }
            }
        }

        /// <summary>
        /// Replaces the gateway's associations as a whole: existing rows are deleted first, then
        /// one row is inserted per current device, so an empty or null list leaves none.
        /// </summary>
        private void UpdateLinkedDeviceAssociationsInDb()
        {
            DeleteAllLinkedDeviceAssociationsInDb();

            if (this.CurrentLinkedDevices == null || !this.CurrentLinkedDevices.Any()) return;

            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                dataContext.NdeGatewayAssociations.InsertAllOnSubmit(this.CurrentLinkedDevices.Select(s =>
                    new NdeGatewayAssociation
                    {
                        Gateway_ID = this.Node_ID,
                        Device_Node_ID = s.AcrId,
                        Device_NameSpace_ID = s.NamespaceId
                    }));
                dataContext.SubmitChanges();
            }
        }

        /// <summary>
        /// Deletes every association row for this gateway in its own submit.
        /// </summary>
        private void DeleteAllLinkedDeviceAssociationsInDb()
        {
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                dataContext.NdeGatewayAssociations.DeleteAllOnSubmit(
                    dataContext.NdeGatewayAssociations.Where(s => s.Gateway_ID == this.Node_ID));
                dataContext.SubmitChanges();
            }
        }

        /// <summary>
        /// Creates a linked lock of the requested type with the next free ACR id, under the
        /// gateway's online door collection; it returns null when no id is found or the type
        /// matches no case.
        /// </summary>
        private EngageLock AddNewEngageDevice(EngageDeviceInfo.EngageDeviceType deviceType)
        {
            EngageLock engageDevice = null;
            try
            {
                var deviceId = GetNewAcrId();

                // A return of -1 from GetNewAcrId means no id is available, and no lock is
                // created.
                if (deviceId != -1)
                {
                    switch (deviceType)
                    {
                        case EngageDeviceInfo.EngageDeviceType.NdeLock:
                            engageDevice = new LinkedEngageLockNde(deviceId, GetOnlineDoorCollection());
                            break;
                        case EngageDeviceInfo.EngageDeviceType.SchlageControl:
                            engageDevice = new LinkedEngageLockSc(deviceId, GetOnlineDoorCollection());
                            break;
                        case EngageDeviceInfo.EngageDeviceType.LeLock:
                            engageDevice = new LinkedEngageLockLe(deviceId, GetOnlineDoorCollection());
                            break;
                        case EngageDeviceInfo.EngageDeviceType.Rmru:
                            engageDevice = new LinkedEngageLockRmru(deviceId, GetOnlineDoorCollection());
                            break;
                        case EngageDeviceInfo.EngageDeviceType.Cte:
                            engageDevice = new LinkedEngageLockCte(deviceId, GetOnlineDoorCollection());
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // IDDataException reaches the handler unchanged, while other errors are traced and
                // wrapped; if the handler does not rethrow, null is returned.
                if (ex is IDDataException)
                {
                    if (AppContext.One.ExHandler.Handle(ex))
                        throw;
                }
                else
                {
                    ex.WriteToTrace();
                    var dataEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
                    if (AppContext.One.ExHandler.Handle(dataEx)) throw dataEx;
                }
            }

            return engageDevice;

        }

        /// <summary>
        /// Prefers the collection held by the first child of this gateway's tree link; when that is
        /// missing, it uses the cached collection or creates and caches a new one.
        /// </summary>
        private BleLockCollection GetOnlineDoorCollection()
        {
            if (this.Link != null && this.Link.AccessObjectLink != null && this.Link.AccessObjectLink.Link.Children.Any() &&
                this.Link.AccessObjectLink.Link.Children[0].AccessObjectLink != null)
                return (BleLockCollection)this.Link.AccessObjectLink.Link.Children[0].AccessCollectionLink;
            else
                return _bleLockCollection ?? (_bleLockCollection = new BleLockCollection(this));
        }

        private static int GetNewAcrId()
        {
            // Asks for the next unused smallint ACR_ID in AccessControlReader; AddNewEngageDevice
            // treats -1 as none found.
            return AccessCommonLookup.FindNextSmallintDatabaseID("AccessControlReader", "ACR_ID");
        }

        /// <summary>
        /// The IpConfigurationMode.
        /// </summary>
        public enum IpConfigurationMode : short
        {
            /// <summary>
            /// ZeroConfig.
            /// </summary>
            ZeroConfig,
            /// <summary>
            /// Static.
            /// </summary>
            Static,
            /// <summary>
            /// DHCP.
            /// </summary>
            Dhcp
        }
    }
}
