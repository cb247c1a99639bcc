using TelmeVan.Access.Common;
using TelmeVan.Sydero;
using static TelmeVan.Sydero.SyderoHelpers;
using TelmeVan.AccessUI.ExtenstionMethods;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common;
using TelmeVan.Common.JournalHandlers;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extenstion;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.WcfClient;
using TelmeVan.WcfClient.CornwallService;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using IDNode = TelmeVan.Premisys.Node;
using DataModel = TelmeVan.Premisys;
using static TelmeVan.Access.Common.Constant;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Summary description for Access Control Reader
    /// </summary>
    public class EngageLock : ACR
    {
        #region Fields

        /// <summary>
        /// Public limits on how many holidays, auto-unlock time zones and time zones a lock
        /// carries; the Read and Update paths in this class store whatever the id lists hold
        /// without checking these counts.
        /// </summary>
        public const short MaxHolidays = 32;
        public const short MaxAutoUnlockTimeZones = 8;
        public const short MaxTimezones = 16;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// Builds a lock with no parent and loads it at once, so NdeSiteId starts at zero and is
        /// filled by Read only when the lock's node has a parent.
        /// </summary>
        public EngageLock(int id) : base(id, null)
        {
            // Read goes through Cache, so this constructor issues several single-row queries
            // unless Cache.LoadData has run beforehand.
            this.Read();
        }

        /// <summary>
        /// Used when a lock is added under a collection: the site id is taken from the collection
        /// before loading, and template values are applied last.
        /// </summary>
        public EngageLock(int id, object parent) : base(id, parent)
        {
            // Any other parent type leaves NdeSiteId at zero, so the fallback in Read may still
            // set it from the node's parent.
            if (parent is NdeLockCollection collection)
            {
                this.NdeSiteId = collection.Node_ID;
            }
            this.ReadCreateIfAbsent();
            // SetDefault runs after the read so the template's values overwrite what was loaded;
            // it only changes properties in memory, and nothing reaches the database until Create
            // or Update runs.
            this.SetDefault();
        }

        /// <summary>
        /// The site id comes from the link node's parent and is set before Read, so the parent-node
        /// fallback in Read, which only runs while NdeSiteId is zero or less, is skipped.
        /// </summary>
        public EngageLock(LinkNode linkNode) : base(linkNode) 
        {
            this.NdeSiteId = linkNode.Parent.Id;
            this.Read();
        }        

        #endregion Constructors

        #region Properties

        /// <summary>
        /// Gets the combination of valid menu option
        /// </summary>
        /// <value></value>
        /// <returns>The valid menu option mask</returns>
        public override int MenuMask => (int)(MenuState.Delete | MenuState.Filter | MenuState.MultiSelect | MenuState.Properties);

        /// <summary>
        /// Gets or sets the site association for NDE locks
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        public int NdeSiteId { get; private set; }

        /// <summary>
        /// Gets or sets the device Id
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        public string DeviceId { get; set; }
      
        /// <summary>
        /// Gets or sets the device type
        /// </summary>
        public EngageDeviceType DeviceType { get; set; }

        /// <summary>
        /// Gets or sets the hardware name
        /// </summary>
        public string HardwareName { get; set; }

        /// <summary>
        /// Gets or sets whether or not first card unlock is enabled
        /// </summary>
        public bool IsFirstCardUnlock { get; set; } = false;

        /// <summary>
        /// Set to true if the beeper is configured to beep.  Regardless of this setting,
        /// the beeper will beep on SC Locked Out alerts and 30 second Server disconnect alerts.
        /// </summary>
        public bool BeeperEnabled { get; set; }

        /// <summary>
        /// The rate at which the lock communicates with the server.  If the CommDataMode is 
        /// commRealtime or commHybrid, this value indicates the frequency at which the Control
        /// Panel checks in to see if there are any pending connection requests for it.  If the CommDataMode
        /// is commInteractive, this value indicates the keepalive rate.
        /// </summary>
        public short UpdateFequency { get; set; }

        /// <summary>
        /// Gets and sets the time zone
        /// </summary>
        public string TimeZoneRegionId { get; set; }

        /// <summary>
        /// The access groups along with their time zones for which to send access decisions to the lock.  
        /// Assign an invalid or -1 value as the Time Zone ID to send no access decisions for this group.
        /// </summary>
        public Dictionary<short, short> AccessGroupTimeZoneDictionary { get; set; }

        /// <summary>
        /// Holds the Locks engage type (IDB, NDEB, LE)
        /// </summary>
        public short EngageType { get; set; }

        /// <summary>
        /// Blink internal led on card read
        /// </summary>
        public bool BlinkIntLed { get; set; }

        /// <summary>
        /// Rapid blink
        /// </summary>
        public bool RapidBlink { get; set; }

        /// <summary>
        /// Holds the Card Read Sensitivity for the lock
        /// </summary>
        public EngageReaderSensitivity ReaderSensitivity { get; set; }

        /// <summary>
        /// Holds the supressed alert settings for the lock
        /// </summary>
        public AlertSelection SuppressedAlerts { get; set; }

        /// <summary>
        /// Holds the setting for invalid card logging
        /// </summary>
        public bool GenerateInvalidCardAudits { get; set; }

        /// <summary>
        /// Set to true when more than one controller is being added
        /// at the same time
        /// </summary>
        public bool ManualAdd { get; set; }

        /// <summary>
        /// The engage model of the ndeLock
        /// </summary>
        public EngageModelHelper.EngageModel Model { get; private set; }

        /// <summary>
        /// The engage model type of the ndeLock
        /// </summary>
        public EngageModelHelper.EngageModelType ModelType { get; private set; }

        /// <summary>
        /// Stores a list of holiday ids which are associated with the ndelock based on EventId and EventNamespaceId
        /// </summary>
        public List<short> HolidayNodeIds { get; set; } = new List<short>();

        /// <summary>
        /// Stores a list of autoUnlockTimeZone ids which are associated with the ndelock based on EventId and EventNamespaceId
        /// </summary>
        public List<short> AutoUnlockTimezoneIds { get; set; } = new List<short>();

        #endregion Properties

        #region Cache 

        /// <summary>
        /// Static store shared by every EngageLock: after LoadData each getter searches in-memory
        /// lists, and while a list is null the getter opens its own data context and queries just
        /// the rows it needs. Loaded data is a snapshot; Update and the delete helpers write
        /// straight to the database, so call ClearData (or LoadData again) before relying on
        /// changes made after loading.
        /// </summary>
        public static class Cache
        {
            private static List<AccessControlReader> _acrList;
            /// <summary>
            /// Only nodes in the NDE lock namespace are loaded, so with the cache filled GetNode
            /// returns null for nodes of other namespaces, whereas the uncached query searches all
            /// nodes.
            /// </summary>
            private static List<IDNode> _nodeList;
            private static List<EdgeDeviceInformation> _edgeDeviceInfo;
            private static List<NdeEventScheduleLockAssociation> _ndeScheduleList;
            private static List<NdeAccessGroupAssignment> _ndeAccessGroupsList;

            public static void LoadData()
            {
                using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    _acrList = db.AccessControlReaders.ToList();
                    _nodeList = db.Nodes.Where(x => x.NameSpace_ID == Node.NameSpaceNdeLock).ToList();
                    _edgeDeviceInfo = db.EdgeDeviceInformations.ToList();
                    _ndeScheduleList = db.NdeEventScheduleLockAssociations.ToList();
                    // With the cache loaded, rows for the none access group or with a -1 time zone
                    // are left out; the uncached branch of GetAccessGroupAssignments applies no
                    // such filter, so results can differ with cache state.
                    _ndeAccessGroupsList = db.NdeAccessGroupAssignments.Where(x => x.AccessGroup_ID != AccessGroup.NoneAccessGroupId && x.NdeTimeZone_ID != -1).ToList();
                }
            }

            /// <summary>
            /// Setting the lists to null is what switches every getter back to querying the
            /// database on each call.
            /// </summary>
            public static void ClearData()
            {
                _acrList = null;
                _nodeList = null;
                _edgeDeviceInfo = null;
                _ndeScheduleList = null;
                _ndeAccessGroupsList = null;
            }

            /// <summary>
            /// Returns null when no reader row has that id, from either the cache or the database.
            /// </summary>
            public static AccessControlReader GetAcccessControlReader(short nodeId)
            {
                if (_acrList != null)
                {
                    return _acrList.FirstOrDefault(x => x.ACR_ID == nodeId);
                }
                else
                {
                    // The context is disposed once the row is returned, so the entity is detached
                    // and edits to it are not saved by this context.
                    using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        return db.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == nodeId);
                    }
                }
            }

            public static IDNode GetNode(short nodeId)
            {
                if (_nodeList != null)
                {
                    return _nodeList.FirstOrDefault(x => x.Node_ID == nodeId);
                }
                else
                {
                    using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        return db.Nodes.FirstOrDefault(x => x.Node_ID == nodeId);
                    }
                }
            }

            /// <summary>
            /// Looks up the edge device record by the lock's device id string; Read passes DeviceId
            /// even when no reader row was found to set it.
            /// </summary>
            public static EdgeDeviceInformation GetEdgeDeviceInformation(string deviceId)
            {
                if (_edgeDeviceInfo != null)
                {
                    return _edgeDeviceInfo.FirstOrDefault(x => x.EdgeDeviceId == deviceId);
                }
                else
                {
                    using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        return db.EdgeDeviceInformations.FirstOrDefault(x => x.EdgeDeviceId == deviceId);
                    }
                }
            }


            /// <summary>
            /// Returns every schedule link of one lock within one event namespace; an empty list,
            /// never null, when none exist.
            /// </summary>
            public static List<NdeEventScheduleLockAssociation> GetSchedules(short nodeId, short namespaceId)
            {
                if (_ndeScheduleList != null)
                {
                    return _ndeScheduleList.Where(x => x.NdeLock_ID == nodeId && x.Event_NameSpace_ID == namespaceId).ToList();
                }
                else
                {
                    using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        return db.NdeEventScheduleLockAssociations.Where(x => x.NdeLock_ID == nodeId && x.Event_NameSpace_ID == namespaceId).ToList();
                    }
                }
            }

            /// <summary>
            /// Builds an access group to time zone map for one lock, e.g. rows (group 3, tz 5) and
            /// (group 4, tz 7) give {3:5, 4:7}. ToDictionary throws ArgumentException if the same
            /// access group appears twice for the lock; no rows give an empty dictionary.
            /// </summary>
            public static Dictionary<short, short> GetAccessGroupAssignments(short nodeId)
            {
                if (_ndeAccessGroupsList != null)
                {
                    return _ndeAccessGroupsList.Where(x => x.NdeLock_ID == nodeId).Select(x => new { x.AccessGroup_ID, x.NdeTimeZone_ID }).ToDictionary(x => x.AccessGroup_ID, x => x.NdeTimeZone_ID);
                }
                else
                {
                    using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        return db.NdeAccessGroupAssignments.Where(x => x.NdeLock_ID == nodeId).Select(x => new { x.AccessGroup_ID, x.NdeTimeZone_ID }).ToDictionary(x => x.AccessGroup_ID, x => x.NdeTimeZone_ID);
                    }
                }
            }

            /// <summary>
            /// Holiday links are the schedule rows stored under the holiday namespace id.
            /// </summary>
            public static List<NdeEventScheduleLockAssociation> GetHolidays(short nodeId)
            {
                return GetSchedules(nodeId, NdeEventScheduleLockAssociation.HolidayNamespaceId);
            }

            /// <summary>
            /// Auto-unlock time zone links are the schedule rows stored under the time zone
            /// namespace id.
            /// </summary>
            public static List<NdeEventScheduleLockAssociation> GetTimeZones(short nodeId)
            {
                return GetSchedules(nodeId, NdeEventScheduleLockAssociation.TimeZoneNamespaceId);
            }

        }

        #endregion Cache

        #region AccessBase Methods

        /// <summary>
        /// Creates a new object and its direct and indirect inherited object's data
        /// </summary>
        /// <returns></returns>
        public override void Create()
        {
            // Parent must be an AccessBOCollection; any other parent makes the casts below throw,
            // which the general catch turns into a CreateDataException.
            try
            {
                // The name is the collection's child name followed by the node id, e.g. a child
                // name of "Lock" and Node_ID 12 give "Lock(ID: 12)".
                this.Name = $"{((AccessBOCollection)this.Parent).ChildName}" + $"(ID: {Node_ID})";
                this.Description = Constant.Description + Name;
                // Defaults are set before base.Create so they are already in place when the base
                // object is created.
                this.InitializeDefaultAcrValues();

                // Must run before SaveEngageSpecificProperties, which finds the reader row by
                // Node_ID and writes nothing when that row does not exist yet.
                base.Create();

                // Writes only the Engage fields held on the reader row; device id, time zone
                // region, update frequency, hardware name and first card unlock are written later
                // by Update.
                SaveEngageSpecificProperties();

                // Attaches the new lock to the parent collection's link node in the reader tree.
                this.AssociateLinkNode(((AccessBOCollection)this.Parent).Link, TreeType.Reader, false);
            }
            catch (CreateDataException createDataException)
            {
                // The handler decides whether to rethrow; when it returns false the exception is
                // dropped and Create returns as if it had succeeded.
                if (AppContext.One.ExHandler.Handle(createDataException))
                {
                    throw;
                }
            }
            catch (Exception exp)
            {
                // Any other exception is traced and wrapped so callers only see
                // CreateDataException.
                Trace.WriteLine(Constant.LabelSource + exp.Source + ", " + Constant.LabelDescription + exp.Message);

                CreateDataException createDataException = new CreateDataException(exp, Constant.ExceptionFailAccessBoCreate, GetType().Name);

                if (AppContext.One.ExHandler.Handle(createDataException))
                {
                    throw createDataException;
                }
            }
        }

        /// <summary>
        /// Loads/refres this object with data from database
        /// 
        /// Note that you can aggregate the object using this object directly
        /// In this case, this object must read all its part out.
        /// </summary>
        /// <exception cref="ReadDataException"></exception>        
        public override void Read()
        {
            try
            {
                // Runs first so the base fields, Node_ID and NameSpaceID among them, are loaded
                // before the lookups below use them.
                base.Read();
                var readerDetails = EngageLock.Cache.GetAcccessControlReader(this.Node_ID);
                // When no reader row exists, all Engage properties keep the values they already
                // had.
                if (readerDetails != null)
                {
                    this.BeeperEnabled = readerDetails.BeeperEnabled;
                    this.DeviceId = readerDetails.LockIdentifier;
                    this.TimeZoneRegionId = readerDetails.TimeZoneRegionId;
                    this.UpdateFequency = readerDetails.LockUpdateFrequency;
                    this.HardwareName = readerDetails.HardwareName;
                    // A null EngageType column keeps the current value rather than resetting it.
                    this.EngageType = readerDetails.EngageType ?? this.EngageType;
                    this.BlinkIntLed = readerDetails.BlinkIntLed;
                    this.RapidBlink = readerDetails.RapidBlink;
                    // Enum.ToObject does not check the value, so a stored number with no matching
                    // member yields an undefined EngageReaderSensitivity rather than an error.
                    this.ReaderSensitivity = (EngageReaderSensitivity)Enum.ToObject(typeof(EngageReaderSensitivity), readerDetails.ReaderSensitivity);
                    this.SuppressedAlerts = (AlertSelection)readerDetails.SuppressedAlerts;
                    this.GenerateInvalidCardAudits = readerDetails.GenerateInvalidCardAudits;

                    // A null column is read as false, so first card unlock is never left at a
                    // previous value here.
                    if (readerDetails.IsFirstCardUnlock != null)
                    {
                        IsFirstCardUnlock = readerDetails.IsFirstCardUnlock.Value;
                    }
                    else
                    {
                        IsFirstCardUnlock = false;
                    }
                }

                // NDE Lock does not save namespaceId at this time so setting it here
                if (NdeSiteId <= 0 && NameSpaceID == (int)NDEReaders.NdeLockAssociation)
                {
                    // Only runs while no site id has been set; with the cache loaded the node is
                    // found only if it is in the NDE lock namespace, otherwise nothing changes.
                    var node  = Cache.GetNode(Node_ID);

                    if (node != null && node.Parent_Node_ID.HasValue)
                    {
                        NdeSiteId = node.Parent_Node_ID.Value;
                    }
                }

                // DeviceType changes only when an edge device record exists and its Model is set;
                // otherwise it keeps its current value.
                var result = EngageLock.Cache.GetEdgeDeviceInformation(this.DeviceId);
                if (result != null)
                {
                    if (result.Model != null)
                        this.DeviceType = (EngageDeviceType)result.Model.Value;
                }

                // The lists are replaced rather than appended to, so calling Read twice on one
                // instance does not duplicate the ids.
                this.HolidayNodeIds = EngageLock.Cache.GetHolidays(this.Node_ID).Select(s => s.Event_ID).ToList();
                // Like the holiday list, this replaces the whole list with the lock's auto-unlock
                // time zone event ids.
                this.AutoUnlockTimezoneIds = EngageLock.Cache.GetTimeZones(this.Node_ID).Select(s => s.Event_ID).ToList();
                // The dictionary is replaced with a fresh one, empty when the lock has no
                // assignments.
                this.AccessGroupTimeZoneDictionary = EngageLock.Cache.GetAccessGroupAssignments(this.Node_ID);
                // Model and ModelType are derived from the namespace and device id after all
                // loading, so they reflect the DeviceId just read.
                this.Model = EngageModelHelper.GetModel(NameSpaceID, DeviceId);
                ModelType = EngageModelHelper.GetModelType(NameSpaceID, DeviceId);
            }
            catch (ReadDataException rdEx)
            {
                // An already typed ReadDataException is passed on unchanged when the handler asks
                // for it.
                if (AppContext.One.ExHandler.Handle(rdEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                ReadDataException readDataException = new ReadDataException(ex, ExceptionFailAccessBoRead, this.GetType().Name);

                if (AppContext.One.ExHandler.Handle(readDataException))
                {
                    throw readDataException;
                }
            }
        }

        /// <summary>
        /// Updates this object and its direct and indirect inherited object's data
        /// </summary>   
        public override void Update()
        {
            try
            {
                // The reader row is saved first and in its own context; if no row has this id, the
                // fields are silently not saved and the remaining steps still run.
                using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var readerModel = db.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == Node_ID);

                    if (readerModel != null)
                    {
                        readerModel.BeeperEnabled = BeeperEnabled;
                        readerModel.LockIdentifier = DeviceId;
                        readerModel.TimeZoneRegionId = TimeZoneRegionId;
                        readerModel.LockUpdateFrequency = UpdateFequency;
                        readerModel.IsFirstCardUnlock = IsFirstCardUnlock;
                        readerModel.HardwareName = HardwareName;
                        readerModel.EngageType = EngageType;
                        readerModel.BlinkIntLed = BlinkIntLed;
                        readerModel.RapidBlink = RapidBlink;
                        readerModel.ReaderSensitivity = (int)ReaderSensitivity;
                        readerModel.SuppressedAlerts = (long)SuppressedAlerts;
                        readerModel.GenerateInvalidCardAudits = GenerateInvalidCardAudits;

                        db.SubmitChanges();
                    }
                }

                // The service record for the device is fetched, or created fresh when the service
                // returns null, then its id and model are set and sent back, so an update also
                // creates the record if needed.
                using (var cornwallService = ServiceClientHelper.GetCornwallServiceClient())
                {
                    var result = cornwallService.GetEdgeDeviceInformation(this.DeviceId) ?? new EdgeDeviceInformation();
                    result.EdgeDeviceId = this.DeviceId;

                    // The device type enum is stored as its short value, the same value Read casts
                    // back.
                    result.Model = (short)DeviceType;

                    cornwallService.SetEdgeDeviceInformation(result);

                }

                // Holiday links, auto-unlock links and access group assignments are each deleted
                // and reinserted on separate connections before base.Update; a failure in a later
                // step leaves the earlier ones committed.
                UpdateLinkedNdeHolidays();
                UpdateLinkedNdeAutoUnlockTimeZones();
                // Journals differences against the database before replacing the rows, so it has
                // to run after the in-memory dictionary holds the new assignments.
                UpdateAccessGroupAssignments();
                base.Update();
            }
            catch (UpdateDataException updateDataException)
            {
                // A typed UpdateDataException is passed on unchanged; the ReadDataException thrown
                // by the link helpers falls to the general catch and is wrapped instead.
                if (AppContext.One.ExHandler.Handle(updateDataException))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                UpdateDataException objectUpdateDataException = new UpdateDataException(ex, ExceptionFailAccessBoUpdate, this.GetType().Name);

                if (AppContext.One.ExHandler.Handle(objectUpdateDataException))
                {
                    throw objectUpdateDataException;
                }
            }
        }

        /// <summary>
        /// Deletes this object and its direct and indirect inherited object's data
        /// </summary>
        public override void Delete()
        {
           
            try
            {
                // The base record goes first, then the card assignments, access group assignments
                // and both kinds of schedule links that point at this lock id.
                base.Delete();
                // Card assignments are matched on both node id and namespace, so rows for the same
                // id in another namespace stay.
                this.DeleteCardAcrAssignments();
                // This helper has no catch of its own, so its failures reach the general catch
                // below and become a DeleteDataException.
                this.DeleteAccessGroupAssignments();
                this.DeleteLinkedNdeHolidays();
                this.DeleteLinkedNdeAutoUnlockTimeZones();
            }
            catch (DeleteDataException deleteDataException)
            {
                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                DeleteDataException objectDeleteDataException = new DeleteDataException(ex, ExceptionFailAccessBoDelete, this.GetType().Name);

                if (AppContext.One.ExHandler.Handle(objectDeleteDataException))
                {
                    throw objectDeleteDataException;
                }
            }
        }

        /// <summary>
        /// Gets the proper property dialog
        /// </summary>
        /// <returns></returns>
        public override PropertiesBase GetPropertiesDialog()
        {
            // Opens the lock properties dialog in the edit mode held by the base object.
            return new NdeLockProperties(this, this.isEditMode);
        }

        /// <summary>
        /// Intentionally empty override; the name of an Engage lock does not follow an IO board.
        /// </summary>
        public override void UpdateNameBasedOnIoBoard(string sioName, int pointIndex)
        {
            // Do nothing, locks do not have a name field
        }

        /// <summary>
        /// Handles the object deletion dialog
        /// </summary>
        /// <exception cref="DeleteDataException"></exception> 
        public override DeleteDialogResult DeleteDialog()
        {
            // Starts from a default result, which is what the caller gets if an exception is
            // swallowed by the handler.
            DeleteDialogResult result = new DeleteDialogResult();
            try
            {
                using (ComponentSingleDeletionForm deletionForm = new ComponentSingleDeletionForm(this))
                {
                    // When other items refer to this lock, the related-items form is shown and the
                    // lock is deleted only when the user confirms with OK; with no related items
                    // the base dialog handles the prompt.
                    if (deletionForm.RelatedItemsView.Rows.Count > 0)
                    {
                        deletionForm.ShowDialog();

                        result = deletionForm.DeleteDialogResult;
                        if (result.Result == DialogResult.OK)
                        {
                            this.Delete();
                        }
                    }
                    else
                    {
                        result = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException idDataEx)
            {
                if (AppContext.One.ExHandler.Handle(idDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Any other failure is wrapped in a DeleteDataException with a fixed message.
                DeleteDataException deleteDataException = new DeleteDataException("Failed to delete the database records.", ex);

                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw deleteDataException;
                }
            }
            return result;
        }

        #endregion AccessBase Methods

        #region Methods

        /// <summary>
        /// Sets the initial AccessControlReader (ACR) specific values
        /// </summary>
        private void InitializeDefaultAcrValues()
        {
            // New locks start with no controller, no preconfigured reader type, the online offline
            // mode, a strike time of 10, Engage type 1, normal sensitivity, no suppressed alerts
            // and invalid card audits on.
            this.ScpId = (short)IoBoardObjectId.NoController;
            this.ReaderConfigurationId = (short)PreconfiguredAcrType.None;
            this.OfflineModeId = (short)PredefinedACR.U900Online;
            this.StrikeMinimumTime = 10;
            this.EngageType = 1;
            this.ReaderSensitivity = EngageReaderSensitivity.Normal;
            this.SuppressedAlerts = AlertSelection.None;
            this.GenerateInvalidCardAudits = true;
        }

        /// <summary>
        /// Pushes the Engage-only fields onto the reader row created by base.Create; it does
        /// nothing when the row is not found.
        /// </summary>
        private void SaveEngageSpecificProperties()
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var readerModel = db.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == Node_ID);

                if (readerModel != null)
                {
                    readerModel.BeeperEnabled = BeeperEnabled;
                    readerModel.BlinkIntLed = BlinkIntLed;
                    readerModel.RapidBlink = RapidBlink;
                    readerModel.EngageType = EngageType;
                    readerModel.ReaderSensitivity = (int)ReaderSensitivity;
                    readerModel.SuppressedAlerts = (long)SuppressedAlerts;
                    readerModel.GenerateInvalidCardAudits = GenerateInvalidCardAudits;

                    db.SubmitChanges();
                }
            }
        }

        /// <summary>
        /// Updates the Nde Lock Holiday link record
        /// </summary>
        private void UpdateLinkedNdeHolidays()
        {
            // First delete what is currently there
            this.DeleteLinkedNdeHolidays();

            // A null or empty list still clears the existing holiday links, because the delete
            // above has already run.
            if (this.HolidayNodeIds == null || !this.HolidayNodeIds.Any())
            {
                return;
            }

            try
            {
                using (var sqlConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlConnection.Open();

                    // Each holiday id is inserted with its own command on one open connection and
                    // without a transaction, so a failure partway leaves only the earlier ids
                    // linked; duplicate ids in the list are inserted once per occurrence.
                    foreach (var holidayId in this.HolidayNodeIds)
                    {
                        using (SqlCommand sqlCommand = new SqlCommand(
                            @"INSERT INTO NdeEventScheduleLockAssociations (NdeLock_ID, Event_ID, Event_NameSpace_ID)
                                                                    VALUES (@lockNodeId, @eventId, @eventNameSpaceId)", sqlConnection))
                        {
                            sqlCommand.Parameters.AddWithValue("@lockNodeId", this.Node_ID);
                            sqlCommand.Parameters.AddWithValue("@eventId", holidayId);
                            sqlCommand.Parameters.AddWithValue("@eventNameSpaceId", NdeEventScheduleLockAssociation.HolidayNamespaceId);

                            sqlCommand.ExecuteNonQuery();
                        }
                    }

                    sqlConnection.Close();
                }
            }
            catch (Exception ex)
            {
                // Failures are traced and offered to the handler as a ReadDataException; if the
                // handler declines, the method returns normally with whatever rows were already
                // inserted.
                ex.WriteToTrace();
                var rde = new ReadDataException(ex, "Failed to update NDE Holiday links");

                if (AppContext.One.ExHandler.Handle(rde))
                {
                    throw rde;
                }
            }
        }

        /// <summary>
        /// Deletes NdeLock Holiday link record
        /// </summary>
        private void DeleteLinkedNdeHolidays()
        {
            try
            {
                using (var sqlConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlConnection.Open();

                    // Only rows under the holiday namespace are removed, so the lock's auto-unlock
                    // time zone links in the same table are untouched.
                    using (SqlCommand sqlCommand = new SqlCommand(
                        @"delete from NdeEventScheduleLockAssociations
                                                    where NdeLock_ID = @lockNodeId and 
                                                          Event_NameSpace_ID = @eventNameSpaceId", sqlConnection))
                    {
                        sqlCommand.Parameters.AddWithValue("@lockNodeId", this.Node_ID);
                        sqlCommand.Parameters.AddWithValue("@eventNameSpaceId", NdeEventScheduleLockAssociation.HolidayNamespaceId);

                        sqlCommand.ExecuteNonQuery();
                    }

                    sqlConnection.Close();
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var rde = new ReadDataException(ex, "Failed to delete NDE Holiday links");

                if (AppContext.One.ExHandler.Handle(rde))
                {
                    throw rde;
                }
            }
        }

        private void UpdateLinkedNdeAutoUnlockTimeZones()
        {
            // First delete what is currently there
            this.DeleteLinkedNdeAutoUnlockTimeZones();

            // A null or empty list leaves the lock with no auto-unlock time zone links, since the
            // delete above already ran.
            if (this.AutoUnlockTimezoneIds == null || !this.AutoUnlockTimezoneIds.Any())
            {
                return;
            }

            try
            {
                using (var sqlConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlConnection.Open();

                    // One insert per id, sharing the connection but not a transaction, tagged with
                    // the time zone namespace so holiday rows stay separate.
                    foreach (var doorHeldOpenTimeZoneId in this.AutoUnlockTimezoneIds)
                    {
                        using (SqlCommand sqlCommand = new SqlCommand(
                            @"INSERT INTO NdeEventScheduleLockAssociations (NdeLock_ID, Event_ID, Event_NameSpace_ID)
                                                                    VALUES (@lockNodeId, @eventId, @eventNameSpaceId)", sqlConnection))
                        {
                            sqlCommand.Parameters.AddWithValue("@lockNodeId", this.Node_ID);
                            sqlCommand.Parameters.AddWithValue("@eventId", doorHeldOpenTimeZoneId);
                            sqlCommand.Parameters.AddWithValue("@eventNameSpaceId", NdeEventScheduleLockAssociation.TimeZoneNamespaceId);

                            sqlCommand.ExecuteNonQuery();
                        }
                    }

                    sqlConnection.Close();
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var rde = new ReadDataException(ex, "Failed to update NDE Auto Unlock links");

                if (AppContext.One.ExHandler.Handle(rde))
                {
                    throw rde;
                }
            }
        }

        /// <summary>
        /// Deletes NdeLock Auto Unlock TZ link record
        /// </summary>
        private void DeleteLinkedNdeAutoUnlockTimeZones()
        {
            try
            {
                using (var sqlConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlConnection.Open();

                    // Removes only time zone namespace rows for this lock, leaving holiday links
                    // in the same table.
                    using (SqlCommand sqlCommand = new SqlCommand(
                        @"delete from NdeEventScheduleLockAssociations
                                                    where NdeLock_ID = @lockNodeId and 
                                                          Event_NameSpace_ID = @eventNameSpaceId", sqlConnection))
                    {
                        sqlCommand.Parameters.AddWithValue("@lockNodeId", this.Node_ID);
                        sqlCommand.Parameters.AddWithValue("@eventNameSpaceId", NdeEventScheduleLockAssociation.TimeZoneNamespaceId);

                        sqlCommand.ExecuteNonQuery();
                    }

                    sqlConnection.Close();
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var rde = new ReadDataException(ex, "Failed to delete NDE Auto Unlock links");

                if (AppContext.One.ExHandler.Handle(rde))
                {
                    throw rde;
                }
            }
        }

        /// <summary>
        /// Deletes ACR card assignments
        /// </summary>
        private void DeleteCardAcrAssignments()
        {
            try
            {
                using (var sqlConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlConnection.Open();

                    // Clears every card assignment for this lock's node id and namespace; errors
                    // are traced and offered to the handler.
                    using (SqlCommand sqlCommand = new SqlCommand(
                        @"delete from CardAcrAssignment
                                                    where Node_ID = @lockNodeId and 
                                                          Namespace_ID = @lockNameSpaceId", sqlConnection))
                    {
                        sqlCommand.Parameters.AddWithValue("@lockNodeId", this.Node_ID);
                        sqlCommand.Parameters.AddWithValue("@lockNameSpaceId", this.NameSpaceID);

                        sqlCommand.ExecuteNonQuery();
                    }

                    sqlConnection.Close();
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                ReadDataException rde = new ReadDataException(ex, "Failed to delete Card ACR Assignments");

                if (AppContext.One.ExHandler.Handle(rde))
                {
                    throw rde;
                }
            }
        }

        /// <summary>
        /// deletes access group assignments
        /// </summary>
        private void DeleteAccessGroupAssignments()
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Deletes all assignment rows for this lock in one submit; unlike the other delete
                // helpers, exceptions here go straight to the caller.
                db.NdeAccessGroupAssignments.DeleteAllOnSubmit<NdeAccessGroupAssignment>(db.NdeAccessGroupAssignments.Where(s => s.NdeLock_ID == Node_ID));
                db.SubmitChanges();
            }
        }

        #endregion Methods

        #region Security Methods

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            // Starting at true and combining with AND makes the result exactly the helper's answer
            // for this node, namespace and permission type.
            bool hasPermission = true;

            hasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForNdeLock(this._nodeId, NameSpaceID, permissionType);

            return hasPermission;
        }

        #endregion Security Methods

        /// <summary>
        /// Sealed because the parent-taking constructor calls it, so no derived class can override
        /// what runs during construction. Copies values from the template lock's reader row; it
        /// returns early without changes when there is no template, no template node id or no
        /// reader row.
        /// </summary>
        public sealed override void SetDefault()
        {
            var template = this.TemplateObj;
            if (template == null)
            {
                return;
            }

            if (template.Node_ID == null)
            {
                return;
            }

            // Node_ID is narrowed to short to match the cache lookup key.
            var readerDetails = EngageLock.Cache.GetAcccessControlReader((short)template.Node_ID);
            if (readerDetails == null)
            {
                return;
            }

            // Nullable columns are copied only when they hold a value; otherwise the current
            // property value stays.
            if (readerDetails.Strike_Min_Time != null)
            {
                StrikeMinimumTime = readerDetails.Strike_Min_Time.Value;
            }
            if (readerDetails.ADA_Door_Hold_Open_Time != null)
            {
                AdaDoorHoldOpenTime = readerDetails.ADA_Door_Hold_Open_Time.Value;
            }
            if (readerDetails.IsFirstCardUnlock != null)
            {
                IsFirstCardUnlock = readerDetails.IsFirstCardUnlock.Value;
            }
            BeeperEnabled = readerDetails.BeeperEnabled;
            UpdateFequency = readerDetails.LockUpdateFrequency;
            // EngageType falls back to 1 when the template row has none, unlike Read, which keeps
            // the current value.
            EngageType = 1;
            if (readerDetails.EngageType.HasValue)
            {
                EngageType = readerDetails.EngageType.Value;
            }
            BlinkIntLed = readerDetails.BlinkIntLed;
            RapidBlink = readerDetails.RapidBlink;
            if (readerDetails.TimeZoneRegionId != null)
            {
                TimeZoneRegionId = readerDetails.TimeZoneRegionId;
            }
            if (readerDetails.Door_Hold_Open_Time != null)
            {
                DoorHoldOpenTime = readerDetails.Door_Hold_Open_Time.Value;
            }
            if (readerDetails.Offline_Mode_ID != null)
            {
                OfflineModeId = readerDetails.Offline_Mode_ID.Value;
            }
            if (readerDetails.CDFormatFlag != null)
            {
                CardDataFormatFlag = readerDetails.CDFormatFlag.Value;
            }

            // Assignments are looked up by the template row's Id; an empty result leaves the
            // current dictionary as it is rather than clearing it.
            var result = EngageLock.Cache.GetAccessGroupAssignments(readerDetails.Id);
            if (result != null && result.Any())
            {
                AccessGroupTimeZoneDictionary = result;
            }

            // Copied unconditionally, so the template's audit setting always replaces the current
            // one.
            GenerateInvalidCardAudits = readerDetails.GenerateInvalidCardAudits;
        }

        /// <summary>
        /// Matches event id in any namespace, so holiday and time zone links with the same id both
        /// count; each match builds a lock through the Read constructor, and a lock linked twice
        /// appears twice.
        /// </summary>
        public static List<EngageLock> GetAssociatedNdeLocks(short eventId)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                return db.NdeEventScheduleLockAssociations.Where(s => s.Event_ID == eventId && s.NdeLock_ID > -1).Select(s => new EngageLock(s.NdeLock_ID)).ToList();
            }
        }

        /// <summary>
        /// With up to five names they are listed one per line between blank lines; with more, only
        /// the first five are listed and a count is added, e.g. seven names give five lines
        /// followed by "plus 2 more". The format uses {0} for the list, {1} for the remaining count
        /// and {2} for the newline.
        /// </summary>
        public static string GetTruncatedMultiLineNdeLockNameString(List<string> ndeLockNameList)
        {
            string returnString;

            if (ndeLockNameList.Count <= 5)
            {
                var locationList = String.Join("\n", ndeLockNameList);
                returnString = $"\n\n{locationList}\n\n";
            }
            else
            {
                var locationList = String.Join("\n", ndeLockNameList.Take(5));
                var restOfString = "{2}{2}{0}{2}{2}plus {1} more{2}{2}";

                returnString = string.Format(restOfString, locationList, ndeLockNameList.Count - 5, "\n");
            }

            return returnString;
        }

        /// <summary>
        /// Names come back in the node query's order, not the order of the id list.
        /// </summary>
        public static string GetTruncatedMultiLineNdeLockNameString(List<short> ndeLockIdList)
        {
            return GetTruncatedMultiLineNdeLockNameString(GetAssociatedNdeLockNames(ndeLockIdList));
        }

        /// <summary>
        /// An empty list counts as permitted; otherwise every lock, identified by id and namespace,
        /// must grant AddEdit on the type name mapped from its namespace.
        /// </summary>
        public static bool HasAddEditPermissionForSpecifiedNdeLocks(List<Tuple<short, short>> associatedLockIds)
        {
            if (associatedLockIds.Any())
            {
                return associatedLockIds.All(s => GroupSecurity.UserHasObjectPermission(s.Item1, GetTypeString(s.Item2), AccessPermissionType.AddEdit));
            }

            return true;
        }

        /// <summary>
        /// Maps a link namespace to the type name used for permission checks; any unmatched
        /// namespace falls back to EngageLock.
        /// </summary>
        private static string GetTypeString(short namespaceId)
        {
            switch (namespaceId)
            {
                case (int)NDEReaders.NdeReaderAssociation:
                    return typeof(LinkedEngageLockNde).ToString();
                case (int)NDEReaders.SetPointAssociation:
                    return typeof(LinkedEngageLockSc).ToString();
                case (int)NDEReaders.LockAssociation:
                    return typeof(LinkedEngageLockLe).ToString();
                case (int)NDEReaders.RmruAssociation:
                    return typeof(LinkedEngageLockRmru).ToString();
                case (int)NDEReaders.CteAssociation:
                    return typeof(LinkedEngageLockCte).ToString();
                case (int)NDEReaders.ResidentDoorAssociation:
                    return typeof(ResidentDoor).ToString();
                default:
                    return typeof(EngageLock).ToString();
            }
        }

        /// <summary>
        /// A nodeId of -1 means every event in the namespace. For the time zone namespace, locks
        /// using the time zone through access group assignments are added too. Each lock id is
        /// paired with its node's namespace; ids with no matching node are dropped and duplicates
        /// are kept, e.g. schedule lock 10 plus access group locks 10 and 11 give three pairs.
        /// </summary>
        public static List<Tuple<short, short>> GetAssociatedNdeLockIds(short namespaceId, short nodeId = -1)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var lockIds = db.NdeEventScheduleLockAssociations.Where(s => s.Event_NameSpace_ID == namespaceId && (nodeId == -1 || s.Event_ID == nodeId)).Select(s => s.NdeLock_ID).ToList();

                if (namespaceId == NdeEventScheduleLockAssociation.TimeZoneNamespaceId)
                {
                    lockIds.AddRange(db.NdeAccessGroupAssignments.Where(s => (nodeId == -1 || s.NdeTimeZone_ID == nodeId) && s.NdeLock_ID != -1).Select(s => s.NdeLock_ID).ToList());
                }
                // All lock and lock-link nodes are loaded into memory once, so the per-id matching
                // below runs without further queries.
                var nodes = db.Nodes.Where(s => s.NameSpace_ID == Node.NameSpaceNdeLock ||
                                              s.NameSpace_ID == Node.NameSpaceNdeReaderLink ||
                                              s.NameSpace_ID == Node.NameSpaceNdeSetPointScheduleLink ||
                                              s.NameSpace_ID == Node.NameSpaceNdeLockLink ||
                                              s.NameSpace_ID == Node.NameSpaceNdeRmruLink ||
                                              s.NameSpace_ID == Node.NameSpaceNdeCteLink)
                                 .Select(s => new { s.Node_ID, s.NameSpace_ID }).ToList();
                var namespaces = lockIds.Select(lockId => new { lockId, lockNode = nodes.FirstOrDefault(s => s.Node_ID == lockId) }).Where(a => a.lockNode != null).Select(a => new Tuple<short, short>(a.lockId, a.lockNode.NameSpace_ID)).ToList();

                return namespaces;
            }
        }

        public static List<string> GetAssociatedNdeLockNames(List<short> lockIds)
        {
            // An empty id list returns an empty list without opening a database connection.
            if (!lockIds.Any())
            {
                return new List<string>();
            }

            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var nodes = db.Nodes.Where(s => s.NameSpace_ID == Node.NameSpaceNdeLock ||
                                              s.NameSpace_ID == Node.NameSpaceNdeReaderLink ||
                                              s.NameSpace_ID == Node.NameSpaceNdeSetPointScheduleLink ||
                                              s.NameSpace_ID == Node.NameSpaceNdeLockLink ||
                                              s.NameSpace_ID == Node.NameSpaceNdeRmruLink ||
                                              s.NameSpace_ID == Node.NameSpaceNdeCteLink)
                                 .Select(s => new Tuple<short, string>(s.Node_ID, s.Name)).ToList();
                // Each node whose id is in the list contributes its name once, so duplicate ids do
                // not repeat a name and unknown ids add nothing.
                var locationNames = nodes.Where(s => lockIds.Any(t => t == s.Item1)).Select(s => s.Item2).ToList();

                return locationNames;
            }
        }

        #region Journalling Methods

        /// <summary>
        /// Compares the assignments still in the database with AccessGroupTimeZoneDictionary and
        /// writes one access group journal entry per removed, changed or added group; it must run
        /// before the rows are deleted.
        /// </summary>
        private void JournalChanges()
        {
            var currentAccessGroupAssignments = new Dictionary<short, short>();

            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var accessGroupAssignmentQuery =
                    from accessGroupAssignment in db.NdeAccessGroupAssignments
                    where accessGroupAssignment.NdeLock_ID == this.Node_ID
                    select accessGroupAssignment;

                foreach (var accessGroupAssignment in accessGroupAssignmentQuery)
                {
                    // Add throws if the database holds two rows for the same access group on this
                    // lock.
                    currentAccessGroupAssignments.Add(accessGroupAssignment.AccessGroup_ID, accessGroupAssignment.NdeTimeZone_ID);
                }
            }

            // All time zones are loaded once so both old and new time zone names can be looked up
            // for the journal text.
            var ndeTimeZones = NdeTimeZone.GetAllNdeTimeZones();

            //Check removed or changed access group assignments
            foreach (var accessGroup in currentAccessGroupAssignments)
            {
                string journalComment;
                short value;
                // A group missing from the new dictionary is journaled as removed, an unchanged
                // time zone writes nothing, and a different time zone is journaled with the old
                // name then the new name, e.g. 5 to 7.
                if (AccessGroupTimeZoneDictionary.TryGetValue(accessGroup.Key, out value) == false)
                {
                    journalComment = string.Format(ResUI.AGJWasRemoved, this.Name);
                }
                else if (value == accessGroup.Value)
                {
                    continue;
                }
                else
                {
                    journalComment = string.Format(ResUI.AGJWasChanged, this.Name, ndeTimeZones.Find(tz => tz.Node_ID == accessGroup.Value).Name,
                        ndeTimeZones.Find(tz => tz.Node_ID == value).Name);
                }

                // The journal entry carries the user id and name from the current thread
                // principal, which must be an IDIdentity for the casts to succeed.
                AccessGroupJournalHandler.JournalEdit(
                                ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId,
                                ((IDIdentity)Thread.CurrentPrincipal.Identity).Name,
                                accessGroup.Key,
                                AccessGroup.Read(accessGroup.Key).ToString(),
                                journalComment);
            }

            //Check added access group assignments
            foreach (var accessGroup in this.AccessGroupTimeZoneDictionary)
            {
                // Groups present only in the new dictionary are journaled as added with their time
                // zone name.
                if (!currentAccessGroupAssignments.ContainsKey(accessGroup.Key))
                {
                    AccessGroupJournalHandler.JournalEdit(
                                ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId,
                                ((IDIdentity)Thread.CurrentPrincipal.Identity).Name,
                                accessGroup.Key,
                                AccessGroup.Read(accessGroup.Key).ToString(),
                                string.Format(ResUI.AGJWasAdded, this.Name, ndeTimeZones.Find(tz => tz.Node_ID == accessGroup.Value).Name));
                }
            }
        }

        /// <summary>
        /// Order is journal, delete, insert: journaling needs the old rows, and the insert needs
        /// them gone.
        /// </summary>
        private void UpdateAccessGroupAssignments()
        {
            JournalChanges();
            DeleteAccessGroupAssignments();
            // An empty dictionary leaves the lock with no assignments, since the delete has
            // already run.
            if (!AccessGroupTimeZoneDictionary.Any())
            {
                return;
            }

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Entries with a -1 time zone are skipped, so those groups end with no row, e.g.
                // {3:5, 4:-1} inserts only group 3 with time zone 5.
                db.NdeAccessGroupAssignments.InsertAllOnSubmit(AccessGroupTimeZoneDictionary.Where(s => s.Value != -1).Select(s => new NdeAccessGroupAssignment()
                {
                    AccessGroup_ID = s.Key,
                    NdeLock_ID = this.Node_ID,
                    NdeTimeZone_ID = s.Value,
                }));

                db.SubmitChanges();
            }
        }


        #endregion Journalling

        #region Engage Gateway Specific Stuff


        /// <summary>
        /// Holds the Locks BatteryFailure Mode field
        /// </summary>
        public enum BatteryFailureMode : short
        {
            /// <summary>
            /// Short-based values: 0 lock, 1 unlock, 2 as is.
            /// </summary>
            Lock = 0,
            Unlock = 1,
            Asis = 2
        }

        /// <summary>
        /// One bit per day so days can be combined with OR, e.g. Monday | Friday is 0x02 | 0x20 =
        /// 0x22.
        /// </summary>
        [Flags]
        public enum Weekday
        {
            Sunday = 0x01,
            Monday = 0x02,
            Tuesday = 0x04,
            Wednesday = 0x08,
            Thursday = 0x10,
            Friday = 0x20,
            Saturday = 0x40,
        }

        /// <summary>
        /// Will del the existing rows in the NdeGatewayAssociation table where it is reference in a gateway row.
        /// </summary>
        protected void DeleteAssociations()
        {
            // Removes every gateway association in which this lock is the device.
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                db.NdeGatewayAssociations.DeleteAllOnSubmit<NdeGatewayAssociation>(db.NdeGatewayAssociations.Where(s => s.Device_Node_ID == Node_ID));
                db.SubmitChanges();
            }
        }

        public short GetLinkedGatewayId()
        {
            // A plain NDE lock namespace returns -1 without querying, as does a lock with no
            // association row.
            if (NameSpaceID == Node.NameSpaceNdeLock)
            {
                return -1;
            }

            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var gateway = db.NdeGatewayAssociations.FirstOrDefault(s => s.Device_Node_ID == Node_ID);
                if (gateway != null)
                {
                    return gateway.Gateway_ID;
                }
            }

            return -1;
        }

        protected void UnlinkAndConvert()
        {
            // A result of -1 means no gateway link, and nothing is sent or changed.
            var linkedGatewayId = GetLinkedGatewayId();
            // If this was a normal Lock nothing to do so just return
            if (linkedGatewayId == -1)
            {
                return;
            }

            // The unlink command goes to the gateway's stored IP address, an empty string when the
            // gateway row is missing.
            Gateway.SendUnlinkDeviceCommand(GetGatewayIpAdress(linkedGatewayId), DeviceId);

            // GetLinkedGatewayId queries again here, which still finds the link because
            // DeleteAssociations only runs after this call.
            Gateway.ConvertDevice(Node_ID, NameSpaceID, GetLinkedGatewayId());

            // Association rows are removed last, after both the unlink command and the conversion
            // have used the gateway id.
            DeleteAssociations();
        }

        protected string GetGatewayIpAdress(short gatewayId)
        {
            string ipAddress = string.Empty;
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Only the id and address columns are selected; a missing gateway leaves the empty
                // string.
                var addresse = db.NdeGateways.Select(s => new { s.Gateway_ID, s.IpAddress }).FirstOrDefault(s => s.Gateway_ID == gatewayId);
                if (addresse != null)
                {
                    ipAddress = addresse.IpAddress;
                }
            }
            return ipAddress;
        }

        public static bool NdeSiteKeyConfigured()
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Only the first site row is checked; true needs both its site name and site key
                // to be non-empty.
                var site = db.NdeSiteDetails.FirstOrDefault();
                return site != null && !string.IsNullOrEmpty(site.SiteName) && !string.IsNullOrEmpty(site.SiteKey);
            }
        }

        /// <summary>
        /// Determines if the lock supports the New Lockdown Interior Push Button Releases options
        /// </summary>
        /// <returns></returns>
        public bool SupportsInteriorPushButtonOptions()
        {
            // An undetermined answer from either check is treated as false.
            return (IsLeLock() ?? false) || (IsNdeb() ?? false);
        }

        /// <summary>
        /// Determines if the ndelock is an LE lock
        /// </summary>
        /// <remarks>
        /// This is a more robust test that determines if the ndelock is an LE lock.
        /// Examines the lock type somewhat independent of the ModelType type to see if this lock is an
        /// LE lock type.
        /// Use this procedure over the <see cref="ModelType"/> when all config where the lock is an LE lock
        /// need to be considered.
        /// For example, NDELock and SCReader/STREKA/REX lock derive from NdeLock namespace, but some
        /// of the SCReader/STREKA/REX impersonate (like some NdeLocks) on the lock to work.
        /// LE locks also add more properties and messages beyond what the NdeLock provides.
        ///
        /// Can possibly be identified by namespace, type inheritance tree or device type if actual device id is known.
        /// 
        /// The following methods exist:
        /// 1. check by namespace (fast and easy)
        /// 2. check by type inheritance
        /// 3. check by device type (if type is unknown)
        /// 4. Reevaluate the model type from the device type if none of the 1-3 evaluate to true
        ///
        /// Variations:
        /// NDELock = false
        /// LELock = true
        /// SCReader/STREKA/REX  (namespaces unknown, but they are special NdeLocks) hardware type when viewed as an NdeLock at th the hardware level would be NDELock
        ///
        /// BIG TIP:
        /// If this evaluation is used to enable/disable a command request, then the command request
        /// also needs to be updated to perform command translation for control panel.
        /// </remarks>
        /// <returns>
        /// True - lock is an LE lock type
        /// False - lock is not an LE lock type
        /// If the lock type cannot be determined, null </returns>
        public bool? IsLeLock()
        {
            // Device type is checked before namespace, so a known LE device type reports LE even
            // under an NDE namespace.
            if (DeviceType == EngageDeviceType.LEROW ||
                DeviceType == EngageDeviceType.LEXIT ||
                DeviceType == EngageDeviceType.LEOfficeLock ||
                DeviceType == EngageDeviceType.LEL_BLE ||
                DeviceType == EngageDeviceType.LEXIT_BLE ||
                DeviceType == EngageDeviceType.LEROW_BLE)
            {
                // These are new Engage LE locks added to the FW spec since May 2018
                return true;
            }

            if (this.NameSpaceID == (int)DataModel.Node.NodeType.LeLock ||
                this.NameSpaceID == (int)DataModel.Node.NodeType.LeLockCard)
            {
                return true;
            }

            if (this.NameSpaceID == (int)DataModel.Node.NodeType.NdeLock ||
                this.NameSpaceID == (int)DataModel.Node.NodeType.NdeLockCard ||
                this.NameSpaceID == (int)DataModel.Node.NodeType.SetPointSchedLock ||
                this.NameSpaceID == (int)DataModel.Node.NodeType.SetPointSchedLockCard ||
                this.NameSpaceID == (int)DataModel.Node.NodeType.ResiDoor)
            {
                // SCReader/STREKA/REX namespaces are actually the wrong namespaces,
                // but they impersonate NDELocks and should reasonably be presented as NDELocks
                return false;
            }

            // Last ditch effort, evaluate the model type from device Id, (LE = LE , NDEB or IDB = not LE)
            return IsEngageLeLock(this.DeviceId);
        }

        /// <summary>
        /// Determines whether [ReaderSensitivity] is supported by the <see cref="EngageLock"/>.
        /// </summary>
        /// <returns><c>true</c> if [ReaderSensitivity] is supported; otherwise, <c>false</c>.</returns>
        public bool SupportsReaderSensitivityOption()
        {
            // True for the NDE lock namespace and the LE and NDE lock and card node types; every
            // other namespace returns false.
            return this.NameSpaceID == Node.NameSpaceNdeLock ||
                    this.NameSpaceID == (int)DataModel.Node.NodeType.LeLock ||
                    this.NameSpaceID == (int)DataModel.Node.NodeType.NdeLock ||
                    this.NameSpaceID == (int)DataModel.Node.NodeType.LeLockCard ||
                    this.NameSpaceID == (int)DataModel.Node.NodeType.NdeLockCard;
        }

        /// <summary>
        /// Determines whether the lock identifier belongs to an LE lock
        /// </summary>
        /// <param name="readerLockIdentifier"></param>
        /// <returns></returns>
        private static bool? IsEngageLeLock(string readerLockIdentifier)
        {
            // Reads the model from the lock identifier's properties JSON; a null model gives null,
            // so the caller cannot tell LE or not.
            var model = TelmeVan.Sydero.SyderoHelpers.EngageModelHelper.GetModelFromPropertiesJson(readerLockIdentifier);

            // StartsWith is case-sensitive, e.g. "lerow" gives true, "ndeb" gives false.
            return model?.StartsWith("le");
        }

        /// <summary>
        /// Is Newer Engage Door Lock NDEB?
        /// </summary>
        /// <returns></returns>
        public bool? IsNdeb()
        {
            // The properties JSON is tried first, and the serial number only when that gives null
            // or empty.
            var model = TelmeVan.Sydero.SyderoHelpers.EngageModelHelper.GetModelFromPropertiesJson(DeviceId);

            if (string.IsNullOrEmpty(model))
            {
                model = TelmeVan.Sydero.SyderoHelpers.EngageModelHelper.GetModelFromSerialNumber(DeviceId);
            }
            // True only for an exact, case-sensitive "ndeb"; null when neither source yields a
            // model.
            return model?.Equals("ndeb");
        }

        #endregion Engage Gateway Specific Stuff
    }
}
