/*
 * Builds the controller list for a download dialog, marks which controllers to download, and then
 * downloads them one after another. The private constructor loads every non-encoder controller
 * that has polling enabled into ScpList. Each public constructor then sets Download on the
 * matching entries through the MarkBy helpers. IsResetRequired flags controllers that need a reset
 * and marks stopped ones offline. Download then walks the selected online controllers, downloading
 * panel data and, when needed, cards. Each card download blocks on an AutoResetEvent, released
 * either by a bunch-commands event carrying this model's ClientSessionId or by the timeout timer,
 * which every InProcess event restarts.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Timers;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Access.Common.Utilities;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.BunchCommands;
using TelmeVan.Access.Services.PanelDownload;
using TelmeVan.AccessUI.Objects.SystemGenerated;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Common.Security;
using TelmeVan.Common.Wpf;
using TelmeVan.Common.Wpf.ProgressBar;
using TelmeVan.Logging;
using TelmeVan.Premisys;
using TelmeVan;
using SIOType = TelmeVan.Access.Common.SIOType;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    /// <summary>
    /// Controller models raise PropertyChanged, and this model re-raises it, so anything bound to
    /// the model also sees changes made to individual controller entries.
    /// </summary>
    public class ScpSelectMainModel : NotifyPropertyChangedBase
    {
        private readonly object _asmClientLock = new object();
        /// <summary>
        /// The 30000 ms here is only the starting interval; the private constructor replaces it
        /// with the configured CardDownloadTimeout.
        /// </summary>
        private readonly System.Timers.Timer _downloadTimeOutTimer = new System.Timers.Timer(30000);
        private readonly object _evenClientLock = new object();
        /// <summary>
        /// Created lazily under _asmClientLock by the AsmClient getter with a double-checked null
        /// test; volatile lets the unlocked first test see an instance published by another thread.
        /// </summary>
        private volatile AccessSystemManagerClient _asmClient;
        private volatile BunchCommandsEventClient _eventClient;
        /// <summary>
        /// A random id per model instance; card downloads are requested with it, and the event
        /// handler ignores events whose session id differs.
        /// </summary>
        public Guid ClientSessionId = Guid.NewGuid();
        /// <summary>
        /// Replaced with a fresh unsignalled event for each card download, and set by a Success,
        /// Failed or Cancalled event or by the timeout.
        /// </summary>
        private AutoResetEvent _resetEventDownloadFinished;

        /// <summary>
        /// Loads all eligible controllers unmarked; the public constructors chain here and only
        /// then mark entries, because marking needs ScpList filled.
        /// </summary>
        private ScpSelectMainModel(Boolean isDemo)
        {
            CurrentDownloadStatus = DownloadStatuses.Waiting;
            IsDemo = isDemo;
            Log = new Access.Common.DownloadLog();
            IsCardsDownload = true;
            List<ControllerModel> concreteScpModels = new List<ControllerModel>();
            List<Premisys.Site> sites = Premisys.Site.Enumerate();
            List<Premisys.Channel> channels = Premisys.Channel.Enumerate();
            List<Premisys.SCP> scpList = Premisys.SCP.Enumerate();
            // A missing SCPType_ID is compared as -1, so only controllers typed as encoders or
            // with polling disabled are dropped.
            scpList = scpList.Where(s => ((s.SCPType_ID ?? -1) != (Int16) TelmeVan.Access.Common.ScpType.Encoder) &&
                                         MonitorHW.IsPollingEnabledForAccessBo(null, s.SCP_ID))
                                         .ToList();
            foreach (Premisys.SCP scp in scpList)
            {
                // Precondition: each controller's site and channel must appear in the enumerated
                // lists, since the result of FirstOrDefault is dereferenced directly.
                String sitename = (sites.FirstOrDefault(s => s.Id == scp.SITE_ID).Node.Name);
                // Both ids are cast to Int16 before comparing, so channel and controller ids are
                // matched in the same width.
                String channelName = (channels.FirstOrDefault(ch => ((Int16) ch.Id == (Int16) scp.Channel_ID))
                                              .Node.Name);
                String scpName = scp.Node.Name;
                var concetScpModel = new ControllerModel(scp, scpName, sitename, channelName);
                // Subscribed once per entry; ConcretScpModelPropertyChanged forwards the property
                // name unchanged.
                concetScpModel.PropertyChanged += ConcretScpModelPropertyChanged;
                concreteScpModels.Add(concetScpModel);
            }
            
            Int32 timeOut = 30000;
            // A value that fails to parse, or is zero or negative, falls back to 30000 ms. For
            // example "abc" or "-5" gives 30000, while "60000" gives a 60 second timeout.
            if (!Int32.TryParse(ConfigValue.ReadValue("CardDownloadTimeout", "30000"), out timeOut) || timeOut <= 0)
            {
                timeOut = 30000;
            }
            _downloadTimeOutTimer.Interval = timeOut;
            _downloadTimeOutTimer.Elapsed += DownloadTimeOutTimer_Elapsed;
            // Assigned only after every entry is built and subscribed.
            ScpList = concreteScpModels;
        }

        /// <summary>
        /// Marks each given controller; ids absent from ScpList, such as encoders or controllers
        /// with polling disabled, match no entry and are ignored.
        /// </summary>
        public ScpSelectMainModel(IEnumerable<SCP> controllers, Boolean isDemo)
            : this(isDemo)
        {
            foreach (SCP scp in controllers)
            {
                MarkByScp(scp.SCP_ID);
            }
        }

        /// <summary>
        /// Same marking as the SCP overload, but from raw controller ids.
        /// </summary>
        public ScpSelectMainModel(IEnumerable<Int32> controllersIds, Boolean isDemo)
            : this(isDemo)
        {
            foreach (Int32 id in controllersIds)
            {
                MarkByScp(id);
            }
        }

        /// <summary>
        /// Marks the controllers covered by a tree node, which may be a single object or a
        /// collection.
        /// </summary>
        public ScpSelectMainModel(LinkNode node, Boolean isDemo)
            : this(isDemo)
        {
            InitModel(node);
        }

        public List<ControllerModel> ScpList
        {
            get; set;
        }

        public Boolean IsDemo
        {
            get; set;
        }

        public Boolean IsCardsDownload
        {
            get; set;
        }

        public Access.Common.DownloadLog Log
        {
            get; set;
        }

        /// <summary>
        /// Starts as Waiting. Download sets InProcess, then Success at the end unless a timeout or
        /// Failed event has set Failed, which then stays Failed for the remaining controllers.
        /// </summary>
        public DownloadStatuses CurrentDownloadStatus
        {
            get; set;
        }

		/// <summary>
		/// Looks for Premisys-type controllers in ScpList that have exactly one
		/// AccessControlCabinet SIO. It follows their readers to access control readers, and those
		/// to elevator nodes whose parent namespace id lies strictly between 151 and 162. It
		/// returns the controllers of those elevator readers only when none of their readers has a
		/// configuration below PremisysReader and they own one or two readers in total. In every
		/// other case it returns an empty list.
		/// </summary>
		public List<ControllerModel> FilterDownloadDialogForRackArmorDemo()
		{
			List<Int16> readerIds = new List<short>();
			List<Int16> acrIds = new List<short>();
			// The filter and grouping are lazy, so they run only when the loop below enumerates
			// them, and they read ScpList at that point.
			IEnumerable<IGrouping<Int16, Premisys.SIO>> scpSioGrouping = Premisys.SIO.Enumerate()
				.Where(a => ScpList.Where(t => t.Scp.SCPType_ID == (Int16)SCPType.Premisys).Select(s => s.Scp.SCP_ID).Contains(a.SCP_ID.Value) && a.SIOType_ID == (Int16)SIOType.AccessControlCabinet)
				.GroupBy(b => b.SCP_ID.Value).Where(z => z.Count() == 1);
			List<AccessControlReader> acrsList;
			using (PremisysDataContext dbContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// Counts Cabinet nodes by their stored UI_ID string.
				Int32 cabinetCount = dbContext.Nodes.Count(a => a.UI_ID == "TelmeVan.AccessUI.Objects.Cabinet");
				if (cabinetCount > 1)
				{
					// With more than one cabinet, returns a two-element list of nulls and also
					// replaces ScpList with it, so the controllers the constructor loaded are no
					// longer in ScpList.
					List<ControllerModel> result = new List<ControllerModel>(new ControllerModel[] { null, null });
					ScpList = result;
					return result;
				}
				acrsList = dbContext.AccessControlReaders.ToList();
				foreach (Premisys.SIO item in scpSioGrouping.SelectMany(grouping => grouping))
				{
					// readerIds accumulates across SIOs, and each pass adds the access control
					// readers that reference any reader gathered so far.
					readerIds.AddRange(dbContext.Readers.Where(s => s.SIO_ID == item.SIO_ID && s.SCP_ID == item.SCP_ID).Select(s => s.Reader_ID).Distinct().ToList());
					acrIds.AddRange(
						acrsList.Where(s => s.Reader_Reader_ID != null && readerIds.Contains(s.Reader_Reader_ID.Value)).Select(s => s.ACR_ID).ToList());
				}
				List<Int16> cabinetIds = (from s in dbContext.Nodes
										  where s.Parent_NameSpace_ID > 151 && s.Parent_NameSpace_ID < 162 && s.Parent_Node_ID != null && s.Parent_Node_ID > -1
										  where s.NameSpace_ID == NameSpaceIdEnum.Elevator && acrIds.Contains(s.Node_ID)
										  select s.Node_ID).Distinct().ToList();
				// Distinct controller ids of the access control readers that are elevator nodes in
				// the namespace range above.
				List<Int16?> scpIds = acrsList.Where(a => cabinetIds.Contains(a.ACR_ID)).Select(s => s.SCP_ID).Distinct().ToList();
				List<AccessControlReader> demoReaders =
					acrsList.Where(
						a =>
						scpIds.Contains(a.SCP_ID) &&
						a.Reader_Cfg_ID < (Int16)ReaderTypes.PremisysReader).ToList();
				// Any reader on those controllers with a configuration id below PremisysReader
				// makes the result empty.
				if (demoReaders.Any())
				{
					List<ControllerModel> result = new List<ControllerModel>(0);
					return result;
				}
				// Counts the access control readers on those controllers, not the controllers
				// themselves. For example, one controller with two readers gives 2 and is
				// returned, while three readers give 3 and an empty list.
				Int32 scpCount = acrsList.Where(a => scpIds.Contains(a.SCP_ID)).ToList().Count;
				if (scpCount == 1 || scpCount == 2)
				{
					return ScpList.Where(a => scpIds.Contains(a.Scp.SCP_ID)).ToList();
				}
				List<ControllerModel> scList = new List<ControllerModel>(0);
				return scList;
			}
		}

		/// <summary>
		/// Creates the event client once with a double-checked lock, and on every access reconnects
		/// it if it reports that a connection is required.
		/// </summary>
		private BunchCommandsEventClient EventClient
        {
            get
            {
                if (_eventClient == null)
                {
                    lock (_evenClientLock)
                    {
                        if (_eventClient == null)
                        {
                            _eventClient = new BunchCommandsEventClient();
                        }
                    }
                }
                if (_eventClient.IsConnectRequired)
                {
                    _eventClient.Connect(false);
                }
                return _eventClient;
            }
        }

        /// <summary>
        /// Same lazy creation and reconnect-on-access pattern as EventClient, for the access system
        /// manager client.
        /// </summary>
        private AccessSystemManagerClient AsmClient
        {
            get
            {
                if (_asmClient == null)
                {
                    lock (_asmClientLock)
                    {
                        if (_asmClient == null)
                        {
                            _asmClient = new AccessSystemManagerClient();
                        }
                    }
                }

                if (_asmClient.IsConnectRequired)
                {
                    _asmClient.Connect(false);
                }
                return _asmClient;
            }
        }

        /// <summary>
        /// Re-raises a controller model's property change under the same name on this model.
        /// </summary>
        private void ConcretScpModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged(e.PropertyName);
        }

        [Localizable(false)]
        internal Boolean IsResetRequired(out List<ControllerModel> resetRequerdScpModels)
        {
            resetRequerdScpModels = new List<ControllerModel>();
            Boolean IsResetRequired = false;
            // Only entries marked for download are checked.
            var downloadScList = ScpList.Where(s => s.Download).Select(sc => sc.Scp).ToList();
            List<Premisys.SCP> isRequered;
            List<Premisys.SCP> stopped;

            if (SCP.IsResetRequired(downloadScList, out isRequered, out stopped))
            {
                IsResetRequired = true;
                // Maps each controller returned by SCP.IsResetRequired back to its model by
                // Equals; a controller with no equal model yields a null entry.
                resetRequerdScpModels.AddRange(
                    isRequered.Select(scp => ScpList.FirstOrDefault(s => s.Scp.Equals(scp))));
            }

            // stopped is read whatever IsResetRequired returned, since an out parameter is always
            // assigned by the callee. With three stopped controllers the header reads the header
            // text followed by " 3".
            if (stopped.Count > 0)
            {
                Log.AddHeader(String.Format("{0} {1}", Resources.SCPDownload_LogHeader, stopped.Count.ToString(CultureInfo.InvariantCulture)));
                Log.AddSubHeader(Resources.SCPDownload_LogSubHeader);
            }
            foreach (Premisys.SCP scp in stopped)
            {
                // Stopped controllers are matched to models by Id rather than by Equals.
                ScpList.Where(s => s.Scp.Id == scp.Id)
                       .ToList()
                       .ForEach(
                           s1 =>
                               {
                                   s1.IsOffLine = true;
                               });
                Log.WriteFailure("The Controller:" + scp.Node.Name + " " + " is offline.");
            }

            return IsResetRequired;
        }

        [Localizable(false)]
        internal void Download(IProgressBar progressBar)
        {
            // In demo mode nothing is sent; the status becomes Success and the progress bar closes
            // at once.
            if (AppContext.One.IsDemoMode)
            {
                CurrentDownloadStatus = DownloadStatuses.Success;
                progressBar.IsCompleted = true;
                progressBar.IsVisible = false;
                return;
            }
            CurrentDownloadStatus = DownloadStatuses.InProcess;
            // This query is lazy and is enumerated twice, once for the ids and once for the loop,
            // so IsOffLine from IsResetRequired must be set before Download is called.
            var downloadScpModels = ScpList.Where(s => s.Download && !s.IsOffLine);
            var scpIds = downloadScpModels.Select(sc => sc.Scp.SCP_ID).ToList();
            // The server supplies the progress maximum for the selected controllers, counting
            // cards only when IsCardsDownload is set.
            Int32 maxpoins = AsmClient.GetDownloadPointsCount(scpIds, IsCardsDownload);
            progressBar.Initialize(true, 0, maxpoins);
            // Subscribes and attaches the handler before the first card request, so progress
            // events for the first controller are not missed.
            EventClient.SubscribeToBunchCommandsEvents();
            EventClient.BunchCommandsEventReceived += EventClient_BunchCommandsEventReceived;
            DateTime startDateTime = DateTime.Now;
            AppContext.One.Logger.ServerLog("Start downloading...", Category.User);
            foreach (var controllerModel in downloadScpModels)
            {
                string msg = string.Format("The {0} controller (ID={1}) is started to download.", 
                                            controllerModel.Controller, controllerModel.Scp.Id);
                if (IsCardsDownload)
                    AppContext.One.Logger.ServerLog(msg+" The cards download is required.", Category.User);
                else
                    AppContext.One.Logger.ServerLog(msg + " The cards download is not required.", Category.User);
                
                var scp = controllerModel.Scp;

                string pcname = Environment.MachineName;
                // The current principal's identity must be an IDIdentity, or this cast throws
                // InvalidCastException.
                string username = ((IDIdentity)Thread.CurrentPrincipal.Identity).Name;
                // Opens a download log record tied to the user and machine; its id is needed to
                // close the record below.
                long logId = Premisys.DownloadLog.Start(scp.SCP_ID, username, pcname);

                LockdownModule.CreateProceduresForScp(scp.SCP_ID);
                bool isDemo;
                // Downloads the panel configuration without cards; isDemo comes back from the call
                // and forces a card download even when IsCardsDownload is false.
                SCP.DownloadPanelWithOutCards(scp.SITE_ID.Value, scp.Channel_ID, scp.SCP_ID, true, true, out isDemo, Log, true);

                if (!IsCardsDownload&&isDemo)
                {
                    AppContext.One.Logger.ServerLog("The cards download is required by SCP as download cars necessary option.", Category.User);
                }
                if (IsCardsDownload||isDemo)
                    DownloadCards(scp);
                    
                // The second argument records whether cards were downloaded for this controller.
                Premisys.DownloadLog.MarkLogItemFinished( logId, IsCardsDownload || isDemo);
                AppContext.One.Logger.ServerLog(
                    String.Format( "The {0} controller (ID={1}) is downloaded.",controllerModel.Controller, controllerModel.Scp.Id), Category.User);
                progressBar.Increment();
            }
            TimeSpan elapsed = DateTime.Now.Subtract(startDateTime);
            // Parts are not zero-padded. For example, 2 minutes and 5.04 seconds is logged as
            // 0:2:5.40.
            AppContext.One.Logger.ServerLog($"The Download is finished. It takes {elapsed.Hours.ToString(CultureInfo.InvariantCulture)}:{elapsed.Minutes.ToString(CultureInfo.InvariantCulture)}:{elapsed.Seconds.ToString(CultureInfo.InvariantCulture)}.{elapsed.Milliseconds.ToString(CultureInfo.InvariantCulture)}",
                                            Category.User);

            // Unsubscribes only after every controller is done, since each card download relies on
            // these events to finish.
            EventClient.UnsubscribeToBunchCommandsEvents();
            EventClient.BunchCommandsEventReceived -= EventClient_BunchCommandsEventReceived;

            // A Failed status set during any controller's card download is kept; otherwise the run
            // ends as Success.
            if (CurrentDownloadStatus != DownloadStatuses.Failed)
                CurrentDownloadStatus = DownloadStatuses.Success;
            progressBar.IsCompleted = true;
            progressBar.IsVisible = false;
        }
        
        /// <summary>
        /// Creates the event before sending the request, so a fast reply finds the new event, and
        /// starts the timer first, so a request that never answers still times out.
        /// </summary>
        private void DownloadCards(Premisys.SCP scp)
        {
            _resetEventDownloadFinished = new AutoResetEvent(false);
            _downloadTimeOutTimer.Start();
            AsmClient.DownloadCards(scp.SCP_ID, ClientSessionId);
            // Blocks until the event handler or the timeout sets the event.
            _resetEventDownloadFinished.WaitOne();
        }

        private void DownloadTimeOutTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            // Runs on a thread-pool thread from System.Timers.Timer. It records a timed-out
            // failure and releases the waiting download, so the loop goes on to the next panel.
            Log.WriteFailure(Resources.OperationTimedOut);
            Log.UpdateLog();
            // Marks the whole run Failed, so Download does not overwrite it with Success.
            CurrentDownloadStatus = DownloadStatuses.Failed;
            _resetEventDownloadFinished.Set();
            // System.Timers.Timer repeats by default, so stopping it keeps the timeout from firing
            // again.
            _downloadTimeOutTimer.Stop();
        }

        /// <summary>
        /// Handles events for this model's session only. An InProcess event stops the timer, copies
        /// the server's log items into Log and restarts the timer, so the timeout measures the gap
        /// between progress events rather than the total time. With 30000 ms, a download that
        /// reports every 10 seconds never times out.
        /// </summary>
        private void EventClient_BunchCommandsEventReceived(object sender, BunchCommandsEventArgs args)
        {
            if (args.Event.ClientSessionId == ClientSessionId)
            {
                switch ((DownloadStatuses)args.Event.DownloadStatus)
                {
                    case DownloadStatuses.InProcess:
                    {
                        _downloadTimeOutTimer.Stop();
                        if (args.Event.LogItems.Count > 0)
                        {
                            foreach (BriefLogItem item in args.Event.LogItems)
                            {
                                switch ((LogItemTypes)item.LogItemType)
                                {
                                    case LogItemTypes.Header:
                                        {
                                            Log.AddHeader(item.Item);
                                            break;
                                        }
                                    case LogItemTypes.SubHeader:
                                        {
                                            Log.AddSubHeader(item.Item);
                                            break;
                                        }
                                    case LogItemTypes.OperationSuccess:
                                        {
                                            Log.WriteSuccess(item.Item);
                                            break;
                                        }
                                    case LogItemTypes.OperationFailed:
                                        {
                                            Log.WriteFailure(item.Item);
                                            break;
                                        }
                                }
                            }
                        }
                        // Restarting here resets the timeout period from this event.
                        _downloadTimeOutTimer.Start();
                        break;
                    }
                    case DownloadStatuses.Success:
                    {
                        _resetEventDownloadFinished.Set();
                        _downloadTimeOutTimer.Stop();
                        break;
                    }
                    case DownloadStatuses.Failed:
                    {
                        // A failed event is logged with the same timed-out text the timer uses,
                        // and also marks the run Failed.
                        Log.WriteFailure(Resources.OperationTimedOut);
                        CurrentDownloadStatus = DownloadStatuses.Failed;
                        _resetEventDownloadFinished.Set();
                        _downloadTimeOutTimer.Stop();
                        break;
                    }
                    // A cancelled download releases the wait without setting Failed, so the run
                    // can still end as Success.
                    case DownloadStatuses.Cancalled:
                    {
                        _resetEventDownloadFinished.Set();
                        _downloadTimeOutTimer.Stop();
                        break;
                    }
                }
                // Refreshes the log after every event for this session, including statuses not
                // listed above.
                Log.UpdateLog();
            }
        }

        /// <summary>
        /// Lazily creates and stores the node's business object or collection, then marks
        /// controllers according to the node's namespace. Site, channel, controller and time zone
        /// collections mark each member. Other child collections mark the single controller they
        /// belong to. Namespaces not listed mark nothing.
        /// </summary>
        private void InitModel(LinkNode node)
        {
            if (node.IsCollection)
            {
                if (node.AccessCollectionLink == null)
                {
                    // The created collection is stored on the node, so later calls reuse it.
                    node.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(node);
                }

                AccessBOCollection boCollection = node.AccessCollectionLink;
                switch (boCollection.NameSpaceID)
                {
                    case (Int16)(NameSpaces.Sites):
                        {
                            SiteCollection siteCol = boCollection as SiteCollection;
                            foreach (Site site in siteCol)
                            {
                                MarkBySite(site.SiteId);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.Channels):
                        {
                            ChannelCollection channelCol = boCollection as ChannelCollection;
                            foreach (Channel channel in channelCol)
                            {
                                MarkByChannel(channel.SiteId, channel.ChannelId);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.SCPs):
                        {
                            SCPCollection scpCol = boCollection as SCPCollection;
                            foreach (SCP scp in scpCol)
                            {
                                MarkByScp(scp.SCP_ID);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.SIOBoards):
                        {
                            SIOCollection sioCol = boCollection as SIOCollection;
                            if (sioCol != null)
                            {
                                MarkByScp(sioCol.SCP_ID);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.Inputs):
                        {
                            InputCollection sioCol = boCollection as InputCollection;
                            if (sioCol != null)
                            {
                                MarkByScp(sioCol.SCP_ID);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.Outputs):
                        {
                            OutputCollection sioCol = boCollection as OutputCollection;
                            if (sioCol != null)
                            {
                                MarkByScp(sioCol.SCP_ID);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.Readers):
                        {
                            ReaderCollection sioCol = boCollection as ReaderCollection;
                            if (sioCol != null)
                            {
                                MarkByScp(sioCol.SCP_ID);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.MonitorPoints):
                        {
                            MonitorPointCollection sioCol = boCollection as MonitorPointCollection;
                            if (sioCol != null)
                            {
                                MarkByScp(sioCol.SCP_ID);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.ControlPoints):
                        {
                            ControlPointCollection sioCol = boCollection as ControlPointCollection;
                            if (sioCol != null)
                            {
                                MarkByScp(sioCol.SCP_ID);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.Doors):
                        {
                            DoorCollection sioCol = boCollection as DoorCollection;
                            if (sioCol != null)
                            {
                                MarkByScp(sioCol.ScpId);
                            }
                            break;
                        }
                    case (Int16)(NameSpaces.TimeZones):
                        {
                            // Time zones mark every controller linked to any zone in the
                            // collection, through MarkByTimeZoneIds.
                            TimeZoneCollection tzCol = boCollection as TimeZoneCollection;
                            List<Int32> tzIds = new List<Int32>();
                            foreach (TelmeVan.AccessUI.TimeZone tz in tzCol)
                            {
                                tzIds.Add(tz.TimeZone_ID);
                            }
                            MarkByTimeZoneIds(tzIds);
                            break;
                        }
                    case (Int16)(NameSpaces.Elevators):
                        {
                            ElevatorCollection sioCol = boCollection as ElevatorCollection;
                            if (sioCol != null)
                            {
                                MarkByScp(sioCol.ScpId);
                            }
                            break;
                        }
                }
            }
            else
            {
                if (node.AccessObjectLink == null)
                {
                    // The created object is stored on the node, so later calls reuse it.
                    node.AccessObjectLink = LinkNodeManager.CreateAccessObject(node);
                }

                AccessBO bo = node.AccessObjectLink;
                switch (node.NamespaceId)
                {
                    case (Int16)(NameSpaces.Site):
                        {
                            Site site = bo as Site;
                            MarkBySite(site.SiteId);
                            break;
                        }
                    case (Int16)(NameSpaces.Channel):
                        {
                            Channel channel = bo as Channel;
                            MarkByChannel(channel.SiteId, channel.ChannelId);
                            break;
                        }
                    case (Int16)(NameSpaces.SCP):
                        {
                            SCP scp = bo as SCP;
                            MarkByScp(scp.SCP_ID);
                            break;
                        }
                    case (Int16)(NameSpaces.SIOBoard):
                        {
                            SIO sio = bo as SIO;
                            MarkByScp(sio.SCP_ID);
                            break;
                        }
                    case (Int16)(NameSpaces.Input):
                        {
                            Input input = bo as Input;
                            MarkByScp(input.SCP_ID);
                            break;
                        }
                    case (Int16)(NameSpaces.Output):
                        {
                            Output output = bo as Output;
                            MarkByScp(output.SCP_ID);
                            break;
                        }
                    case (Int16)(NameSpaces.Reader):
                        {
                            Reader output = bo as Reader;
                            MarkByScp(output.SCP_ID);
                            break;
                        }
                    case (Int16)(NameSpaces.MonitorPoint):
                        {
                            MonitorPoint monitorPoint = bo as MonitorPoint;
                            MarkByScp(monitorPoint.SCP_ID);
                            break;
                        }
                    case (Int16)(NameSpaces.ControlPoint):
                        {
                            ControlPoint controlPoint = bo as ControlPoint;
                            MarkByScp(controlPoint.SCP_ID);
                            break;
                        }
                    case (Int16)(NameSpaces.Door):
                        {
                            Door door = bo as Door;
                            MarkByScp(door.ScpId);
                            break;
                        }
                    case (Int16)(NameSpaces.TimeZone):
                        {
                            TelmeVan.AccessUI.TimeZone tz = bo as TelmeVan.AccessUI.TimeZone;
                            MarkByTimeZoneIds(new List<int> { tz.TimeZone_ID });
                            break;
                        }
                    case (Int16)(NameSpaces.Elevator):
                        {
                            Elevator elevator = bo as Elevator;
                            MarkByScp(elevator.ScpId);
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Marks every controller that has any of the given time zones. A null or empty collection
        /// marks nothing and opens no database context.
        /// </summary>
        private void MarkByTimeZoneIds(ICollection<Int32> timezones)
        {
            if (timezones != null && timezones.Count > 0)
            {
                using (PremisysDataContext dbContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Rows without a controller id are skipped; a controller linked to several
                    // listed zones appears more than once, which is harmless because marking only
                    // sets a flag.
                    var result = dbContext.SCPTimeZones.Where(st => st.SCP_ID.HasValue && timezones.Contains((Int32)st.TimeZone_ID.Value)).Select(st2 => st2.SCP_ID).ToList();

                    foreach (var id in result)
                    {
                        MarkByScp(id.Value);
                    }
                }
            }
        }

        /// <summary>
        /// Sets Download on every entry with this controller id and never clears it; an unknown id
        /// changes nothing.
        /// </summary>
        private void MarkByScp(Int32 scpId)
        {
            foreach (var scpModel in ScpList.Where(scpModel => scpModel.Scp.SCP_ID == scpId))
            {
                scpModel.Download = true;
            }
        }

        /// <summary>
        /// Site and channel must both match. For example, channel 2 on site 1 does not mark channel
        /// 2 on site 3.
        /// </summary>
        private void MarkByChannel(Int32 siteId, Int32 channelId)
        {
            foreach (
                var scpModel in
                    ScpList.Where(
                        scpModel => scpModel.Scp.Channel_ID == channelId && scpModel.Scp.SITE_ID == siteId))
            {
                scpModel.Download = true;
            }
        }

        /// <summary>
        /// Marks every controller on the site, whatever its channel.
        /// </summary>
        private void MarkBySite(Int32 siteId)
        {
            foreach (var scpModel in ScpList.Where(scpModel => scpModel.Scp.SITE_ID == siteId))
            {
                scpModel.Download = true;
            }
        }
    }
}
