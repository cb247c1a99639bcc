/*
 * Builds a list of every controller with its site and channel names, marks some of them for
 * download, then downloads the marked ones. Each public constructor runs the private one to fill
 * SCPList and set the card timeout, then sets Download on matching controllers from an SCP list,
 * an id list, or a tree node (site, channel, controller, child object or time zone).
 * IsResetRequired should run before Download, because it sets IsOffLine on controllers that
 * Download must skip. Download sends each selected online controller its configuration and, when
 * needed, its cards. Each card download blocks on _resetEventDownloadFinished, which is released
 * either by a finishing bunch-command event carrying this ClientSessionId or by
 * DownloadTimeOutTimer.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Access.Eventing.BunchCommands;
using TelmeVan.Access.Services.PanelDownload;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Common.Data;
using TelmeVan.Common.Wpf;
using TelmeVan.Common.Wpf.ProgressBar;
using TelmeVan.Premisys;
using TelmeVan.Services;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models
{
    /// <summary>
    /// it is main model for SCPSelect Model.
    /// </summary>
    public class SCPSelectMainModel : NotifyPropertyChangedBase
    {

        /// <summary>
        /// Starts at 30000 ms; the constructor replaces the interval with the configured card
        /// timeout.
        /// </summary>
        private System.Timers.Timer DownloadTimeOutTimer = new System.Timers.Timer(30000);
        /// <summary>
        /// A new event is created for each card download; DownloadCards waits on it until a
        /// finishing event or the timer releases it.
        /// </summary>
        private System.Threading.AutoResetEvent _resetEventDownloadFinished=null;
        /// <summary>
        /// it is list of controllers.
        /// </summary>
        public List<ControllerModel> SCPList { get; set; }

        /// <summary>
        /// is demo mode.
        /// </summary>
        public bool IsDemo { get; set; }


        /// <summary>
        /// When true, cards go to every selected controller; when false, only to those whose panel
        /// download reports that cards are required. The constructor sets it to true.
        /// </summary>
        public bool IsCardsDownload { get; set; }

        /// <summary>
        /// it is download log.
        /// </summary>
        public DownloadLog Log { get; set; }
        object m_asmClientLock = new object();
        /// <summary>
        /// Volatile, so a thread that skips the lock still sees a fully created client.
        /// </summary>
        volatile AccessSystemManagerClient m_asmClient = null;
        /// <summary>
        /// Gets the ASM client
        /// </summary>
        private AccessSystemManagerClient AsmClient
        {
            // Creates the client on first use, then reconnects it on every access if the
            // connection has dropped, so callers always get a connected client.
            get
            {
                if (m_asmClient == null)
                {
                    lock (m_asmClientLock)
                    {
                        // Checked again inside the lock so that two threads passing the outer
                        // check together create only one client.
                        if (m_asmClient == null) 
                            m_asmClient = new AccessSystemManagerClient();
                    }
                }
                if (m_asmClient.IsConnectRequired) 
                    m_asmClient.Connect(false);
                return m_asmClient;
            }
        }

        /// <summary>
        /// Gets/Sets current donwload status
        /// </summary>
        public DownloadStatuses CurrentDownloadStatus { get; set; }

        #region Ctors

        /// <summary>
        /// it is main ctor.
        /// </summary>
        /// <param name="isDemo"></param>
        private SCPSelectMainModel(bool isDemo)
        {
            // Sites and channels are read once and searched by id for each panel, so the database
            // is not queried again inside the loop.
            CurrentDownloadStatus = DownloadStatuses.NotStarted;
            IsDemo = isDemo;
            Log = new DownloadLog();
            IsCardsDownload = true;
            List<ControllerModel> scpsm = new List<ControllerModel>();
            List<Site> sites = Site.Enumerate();
            List<Channel> channels = Channel.Enumerate();            
            var panels = SCP.Enumerate();
            foreach (var scp in panels)
            {
                string sName = sites.FirstOrDefault(s => s.Id == scp.SITE_ID).Node.Name;
                string chName = channels.FirstOrDefault(ch => ch.Id == scp.Channel_ID).Node.Name;
                string scpName = scp.Node.Name;
                var field = new ControllerModel(scp, scpName, sName, chName);
                // Re-raises each controller's property changes under the same name, so anything
                // bound to this model refreshes when a controller's state changes.
                field.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(ConcretSCPModel_PropertyChanged);
                scpsm.Add(field);
            }
            // Reads CardDownloadTimeout in milliseconds; "45000" gives 45 s, while text that is
            // not a number, or a value of 0 or less, falls back to 30000.
            int timeoutInt=30000;
            if (!int.TryParse(ConfigValue.ReadValue("CardDownloadTimeout", "30000"), out timeoutInt) || timeoutInt <= 0)
                timeoutInt = 30000;
            DownloadTimeOutTimer.Interval = timeoutInt;
            DownloadTimeOutTimer.Elapsed += new System.Timers.ElapsedEventHandler(DownloadTimeOutTimer_Elapsed);
            SCPList = scpsm;
        }

        /// <summary>
        /// Marks controllers by each SCP_ID in the list; an id that no controller has marks
        /// nothing.
        /// </summary>
        public SCPSelectMainModel(List<SCP> controllers, bool isDemo)
            : this(isDemo)
        {
            foreach (var sCP in controllers)
            {
                MarkBySCP(sCP.SCP_ID);
            } 
        }

        public SCPSelectMainModel(List<int> controllersIds, bool isDemo)
            : this(isDemo)
        {
            foreach (var sCP in controllersIds)
            {
                MarkBySCP(sCP);
            }
        }

        
        /// <summary>
        /// Marks the controllers that the given tree node refers to.
        /// </summary>
        public SCPSelectMainModel(LinkNode node, bool isDemo)
            : this(isDemo)
        {
            InitModel(node);
        }
        #endregion

        /// <summary>
        /// Sent with each card download request and compared against incoming events, so progress
        /// that belongs to other sessions is ignored.
        /// </summary>
        public Guid ClientSessionId = Guid.NewGuid();

        object _evenClientLock = new object();
        volatile BunchCommandsEventClient _eventClient = null;
        /// <summary>
        /// Built the same way as AsmClient: it is created once under a lock and reconnected on
        /// access when needed.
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

        #region Private Methods
        private void ConcretSCPModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            OnPropertyChanged(e.PropertyName);
        }

        /// <summary>
        /// Passes the controllers marked for download to SCP.IsResetRequired. When it reports that
        /// some need a reset, the method returns true and fills the out list with their models. The
        /// out list is never null. Separately, every controller returned as needing a download is
        /// flagged IsOffLine and logged as a failure, whether or not any reset is needed.
        /// </summary>
        internal bool IsResetRequired(out List<ControllerModel> resetRequerdScpModels)
        {
            resetRequerdScpModels = new List<ControllerModel>();
            bool res = false;
            List<SCP> scps = this.SCPList.Where(s => s.Download).Select(sc => sc.Scp).ToList();
            List<SCP> scpsToReset=new List<SCP>();
            List<SCP> scpsDownloadRequired=new List<SCP>();
            
            if (SCP.IsResetRequired(scps, out scpsToReset, out scpsDownloadRequired))
            {
                res = true;
                foreach (SCP scpreset in scpsToReset)
                {
                    resetRequerdScpModels.Add(SCPList.FirstOrDefault(scm=>scm.Scp.Equals(scpreset)));  
                }
                
            }

            // The header, which includes the count, is written only when at least one controller
            // is offline.
            if (scpsDownloadRequired.Count > 0)
            {
                Log.AddHeader(string.Format("{0} {1}", Resources.SCPDownload_LogHeader, scpsDownloadRequired.Count.ToString()));
                Log.AddSubHeader(Resources.SCPDownload_LogSubHeader);
            }
            foreach (SCP scpOfline in scpsDownloadRequired)
            {
                // Matches by Id and sets IsOffLine, so Download leaves this controller out of its
                // selection.
                SCPList.Where(s => s.Scp.Id == scpOfline.Id).ToList().ForEach(s1 => s1.IsOffLine = true);
                Log.WriteFailure(string.Format("The Controller:{0} {1}", scpOfline.Node.Name, " is offline."));
            }
            
            return res;
        }

        /// <summary>
        /// the algorithm of download.
        /// </summary>
        /// <param name="progressBar">progress bar</param>
        internal void Download(IProgressBar progressBar)
        {
            // In demo mode nothing is sent; the status goes straight to Completed and the progress
            // bar is hidden.
            if (!AppContext.One.IsDemoMode)
            {
                CurrentDownloadStatus = DownloadStatuses.InProgress;
                // Only controllers that are marked for download and not flagged offline by
                // IsResetRequired.
                IEnumerable<ControllerModel> selectedControllers = SCPList.Where(s => s.Download && !s.IsOffLine);
                var selectedControllerIds = selectedControllers.Select(sc => sc.Scp.SCP_ID).ToList();

                // The server supplies the progress bar's maximum, and that count depends on
                // whether cards are included.
                int totalDownloadPoints = AsmClient.GetDownloadPointsCount(selectedControllerIds, IsCardsDownload);
                progressBar.Initialize(true, 0, totalDownloadPoints);
                // The subscription is made before any card download starts, so no progress event
                // for this session is missed.
                EventClient.SubscribeToBunchCommandsEvents();
                EventClient.BunchCommandsEventReceived += new BunchCommandsEventHandler(EventClient_BunchCommandsEventReceived);
                
                DateTime start = DateTime.Now;
                AppContext.One.Logger.ServerLog("Start downloading...", TelmeVan.Logging.Category.Debug);
                // Controllers are handled one at a time: first the configuration without cards,
                // then, if needed, a card download that blocks.
                foreach (var controllerModel in selectedControllers)
                {
                    string strLog = string.Format("The {0} controller (ID={1}) is started to download.", controllerModel.Controller, controllerModel.Scp.Id);
                    if (IsCardsDownload)
                        AppContext.One.Logger.ServerLog(strLog + " The cards download is required.", TelmeVan.Logging.Category.Debug);
                    else
                        AppContext.One.Logger.ServerLog(strLog + " The cards download is not required.", TelmeVan.Logging.Category.Debug);
                    SCP scp = controllerModel.Scp;
                    bool scpCardsDownloadRequired = false;
                    // Needs SITE_ID to have a value. It reports through scpCardsDownloadRequired
                    // whether this panel needs its cards even when the user did not ask for them.
                    SCP.DownloadPanelWithOutCards(scp.SITE_ID.Value, scp.Channel_ID, scp.SCP_ID, true, true, out scpCardsDownloadRequired, Log,true);
                    if(!IsCardsDownload && scpCardsDownloadRequired)
                        AppContext.One.Logger.ServerLog("The cards download is required by SCP as download cars necessary option.", TelmeVan.Logging.Category.Debug);
                    // Cards are sent if the user asked for them or if the panel requires them.
                    if(IsCardsDownload || scpCardsDownloadRequired)
                    {
                        DownloadCards(scp);
                    }
                    AppContext.One.Logger.ServerLog(string.Format("The {0} controller (ID={1}) is downloaded.", controllerModel.Controller, controllerModel.Scp.Id), TelmeVan.Logging.Category.Debug);
                    progressBar.Increment();
                }
                // Elapsed time is logged as hours:minutes:seconds.milliseconds; a 65.2 s run logs
                // "0:1:5.200".
                TimeSpan ts = DateTime.Now.Subtract(start);
                AppContext.One.Logger.ServerLog(string.Format("The Download is finished. It takes {0}:{1}:{2}.{3}", ts.Hours.ToString(), ts.Minutes.ToString(), ts.Seconds.ToString(), ts.Milliseconds.ToString()), TelmeVan.Logging.Category.Debug);
                EventClient.UnsubscribeToBunchCommandsEvents();
                // Removing a new delegate instance still detaches the handler, because delegates
                // compare equal when their target and method match.
                EventClient.BunchCommandsEventReceived -= new BunchCommandsEventHandler(EventClient_BunchCommandsEventReceived);
            }
            // Reached in both demo and real mode, so the dialog always ends up Completed with the
            // bar hidden.
            CurrentDownloadStatus = DownloadStatuses.Completed;
            progressBar.IsCompleted = true;
            progressBar.IsVisible = false;
        }

        /// <summary>
        /// Blocks the calling thread until this controller's card download finishes or times out.
        /// </summary>
        private void DownloadCards(SCP scp)
        {
            _resetEventDownloadFinished = new System.Threading.AutoResetEvent(false);
            // The timer starts before the request is sent, so a server that never reports progress
            // still releases the wait after one interval.
            DownloadTimeOutTimer.Start();
        
            AsmClient.DownloadCards(scp.SCP_ID, ClientSessionId);
            // The wait has no timeout of its own; only the timer or a finishing event releases it.
            _resetEventDownloadFinished.WaitOne();
        }

        /// <summary>
        /// Releases the waiting DownloadCards call. It also stops the timer, which would otherwise
        /// keep firing, because System.Timers.Timer repeats by default.
        /// </summary>
        void DownloadTimeOutTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            _resetEventDownloadFinished.Set();
            DownloadTimeOutTimer.Stop();
        }

        /// <summary>
        /// Only handles events whose session id matches ClientSessionId; events from other sessions
        /// are ignored.
        /// </summary>
        void EventClient_BunchCommandsEventReceived(object sender, BunchCommandsEventArgs args)
        {
            if (args.Event.ClientSessionId == ClientSessionId)
            {
                switch (args.Event.DownloadStatus)
                {
                    case DownloadStatuses.InProgress:
                        // The timer is stopped here and restarted after the log items are copied,
                        // so the timeout measures the gap between progress events, not the total
                        // duration. With a 30 s interval and events every 10 s, the download never
                        // times out.
                        DownloadTimeOutTimer.Stop();
                        if (args.Event.LogItems.Count > 0)
                        {
                            foreach (var item in args.Event.LogItems)
                            {
                                // Each server log item is copied into the local log under its own
                                // type; types not listed here are dropped.
                                switch (item.LogItemType)
                                {
                                    case DownloadStatus.LogItemTypes.Header:
                                        Log.AddHeader(item.Item);
                                        break;
                                    case DownloadStatus.LogItemTypes.Subheader:
                                        Log.AddSubHeader(item.Item);
                                        break;
                                    case DownloadStatus.LogItemTypes.Success:
                                        Log.WriteSuccess(item.Item);
                                        break;
                                    case DownloadStatus.LogItemTypes.Failure:
                                        Log.WriteFailure(item.Item);
                                        break;
                                }
                            }
                        }
                        DownloadTimeOutTimer.Start();
                        break;


                    // Completed, CompleteWithErrors and NotComleted all end the wait in the same
                    // way: they release DownloadCards and stop the timer.
                    case DownloadStatuses.Completed:
                        _resetEventDownloadFinished.Set();
                        DownloadTimeOutTimer.Stop();
                        break;
                    case DownloadStatuses.CompleteWithErrors:
                        _resetEventDownloadFinished.Set();
                        DownloadTimeOutTimer.Stop();
                        break;
                    case DownloadStatuses.NotComleted:
                        _resetEventDownloadFinished.Set();
                        DownloadTimeOutTimer.Stop();
                        break;
                }
                // The log is refreshed after every event for this session, including statuses not
                // handled by the switch.
                Log.UpdateLog();
            }
        }


        /// <summary>
        /// Releases a pending card download wait, just as a finishing event does.
        /// </summary>
        void CardDownloadMng_FinishBunchCommands(object sender, EventArgs e)
        {
            _resetEventDownloadFinished.Set();
        }
        #endregion

        #region Private method for Init

        /// <summary>
        /// the general logic of parsing.
        /// </summary>
        /// <param name="node">the instance of LinkNode</param>
        private void InitModel(LinkNode node)
        {
            // A collection node and a single-object node are handled separately. Each case lazily
            // creates its access link and then marks the controllers it refers to.
            if (node.IsCollection)
            {
                if (node.AccessCollectionLink == null)
                    node.AccessCollectionLink = LinkNodeManager.Instance.CreateAccessCollection(node);
                
                AccessBOCollection col = node.AccessCollectionLink;
                // Site and channel collections mark every controller under each member. A
                // controller collection marks each member. Child-object collections mark the
                // controller they belong to. A time zone collection marks controllers through a
                // database lookup. An unknown namespace marks nothing.
                switch (col.NameSpaceID)
                {
                    case 0: //sitecol
                        foreach (TelmeVan.Access.Site site in (col as SiteCollection))
                        {
                            MarkBySite(site.SITE_ID);
                        }
                        break;
                    case 2: //channelcol
                        foreach (TelmeVan.Access.Channel channel in (col as ChannelCollection))
                        {
                            MarkByChannel(channel.SITE_ID, channel.Channel_ID);
                        }
                        break;
                    case 4: //scpcol
                        foreach (TelmeVan.Access.SCP scp in (col as SCPCollection))
                        {
                            MarkBySCP(scp.SCP_ID);
                        }
                        break;
                    case 6: //siocol
                        // For child-object collections, a cast that fails is skipped and nothing
                        // is marked.
                        SIOCollection sioc = col as SIOCollection;
                            if (sioc != null)
                                MarkBySCP(sioc.SCP_ID);
                        break;
                    case 16: //inputcol
                        InputCollection ic = col as InputCollection;
                            if (ic != null)
                                MarkBySCP(ic.SCP_ID);
                        break;
                    case 18: //outputcol
                        OutputCollection oc = col as OutputCollection;
                            if (oc != null)
                                MarkBySCP(oc.SCP_ID); 
                        break;
                    case 20: //rdrcol
                        ReaderCollection rdc = col as ReaderCollection;
                            if (rdc != null)
                                MarkBySCP(rdc.SCP_ID);
                        break;
                    case 26: //monitorPointcol
                        MonitorPointCollection mpc = col as MonitorPointCollection;
                            if (mpc != null)
                                MarkBySCP(mpc.SCP_ID);
                        break;
                    case 28: //controlPointcol
                        ControlPointCollection cpc = col as ControlPointCollection;
                            if (cpc != null)
                                MarkBySCP(cpc.SCP_ID);
                        break;
                    case 69: //doorcol
                        DoorCollection dc = col as DoorCollection;
                            if (dc != null)
                                MarkBySCP(dc.ScpId);
                        break;
                    case 71: //elevatorcol
                        ElevatorCollection ec = col as ElevatorCollection;
                            if (ec != null)
                                MarkBySCP(ec.ScpId);
                        break;
                    case 8: //tzcol
                        // All time zone ids are gathered first, so one database query resolves
                        // every controller.
                        List<int> timezones = new List<int>();
                        foreach (TelmeVan.Access.TimeZone timezone in (col as TimeZoneCollection))
                        {
                            timezones.Add(timezone.TimeZone_ID);
                        }
                        MarkByTimeZoneIds(timezones);
                        break;
                    default:
                        break;
                }

            }
            else
            {
                if (node.AccessObjectLink == null)
                    node.AccessObjectLink = LinkNodeManager.Instance.CreateAccessObject(node);

                AccessBO ao = node.AccessObjectLink;
                // A single object is matched on NamespaceId, cast to its type, and its owning
                // site, channel or controller is marked.
                switch (node.NamespaceId)
                {
                    case 1: //site
                        TelmeVan.Access.Site site = ao as TelmeVan.Access.Site;
                        this.MarkBySite(site.SITE_ID);
                        break;
                    case 3: //channel
                        TelmeVan.Access.Channel channel = ao as TelmeVan.Access.Channel;
                        this.MarkByChannel(channel.SITE_ID, channel.Channel_ID);
                        break;
                    case 5: //scp
                        TelmeVan.Access.SCP scp = ao as TelmeVan.Access.SCP;
                        this.MarkBySCP(scp.SCP_ID);
                        break;
                    case 7: //sio
                        SIO sio = ao as SIO;
                        this.MarkBySCP(sio.SCP_ID);
                        break;
                    case 17: //input
                        Input input = ao as Input;
                        this.MarkBySCP(input.SCP_ID);
                        break;
                    case 19: //output
                        Output output = ao as Output;
                        this.MarkBySCP(output.SCP_ID);
                        break;
                    case 21: //rdr
                        Reader rdr = ao as Reader;
                        this.MarkBySCP(rdr.SCP_ID);
                        break;
                    case 29: //controlPoint
                        ControlPoint cp = ao as ControlPoint;
                        this.MarkBySCP(cp.SCP_ID);
                        break;
                    case 27: //monitorPoint
                        MonitorPoint mp = ao as MonitorPoint;
                        this.MarkBySCP(mp.SCP_ID);
                        break;
                    case 70: //door
                        Door door = ao as Door;
                        this.MarkBySCP(door.ScpId);
                        break;
                    case 72: //elevator
                        Elevator elevator = ao as Elevator;
                        this.MarkBySCP(elevator.ScpId);
                        break;
                    case 9: //tz
                        TelmeVan.Access.TimeZone timezone = ao as TelmeVan.Access.TimeZone;
                        // A single time zone goes through the same lookup as a collection, as a
                        // one-item list.
                        this.MarkByTimeZoneIds(new List<int> { timezone.TimeZone_ID });
                        break;
                    default:
                        break;
                }



            }


        }

        /// <summary>
        /// it is mark by timezone Ids.
        /// </summary>
        /// <param name="timezones"></param>
        void MarkByTimeZoneIds(List<int> timezones)
        {
            // A null or empty list does nothing and opens no database connection.
            if (timezones != null && timezones.Count > 0)
            {
                using (PremisysDataContext psc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Reads the SCP_ID of every controller and time zone pairing whose time zone
                    // is in the list, leaving out rows with no SCP_ID. A controller can appear
                    // more than once, which is harmless because marking only sets a flag.
                    List<short?> scpIds = psc.SCPTimeZones.Where(st => st.SCP_ID != null && timezones.Contains((int)st.TimeZone_ID)).Select(st2 => st2.SCP_ID).ToList();
                    foreach (var scpId in scpIds)
                    {
                        // This cast cannot fail on null, because the query already left out rows
                        // with no SCP_ID.
                        MarkBySCP((short)scpId);
                    }
                }
            }
        }

        /// <summary>
        /// it is mark by SCP id.
        /// </summary>
        /// <param name="scpId"></param>
        private void MarkBySCP(int scpId)
        {
            // Sets Download on every controller with this id and never clears it, so marks from
            // several calls add up and repeating a call changes nothing.
            foreach (var controller in this.SCPList)
            {
                if (controller.Scp.SCP_ID == scpId)
                    controller.Download = true;
            }
        }

        /// <summary>
        /// it is mark by channel id and site id.
        /// </summary>
        /// <param name="siteId">the site id</param>
        /// <param name="channelId">the channel id</param>
        private void MarkByChannel(int siteId, int channelId)
        {
            foreach (var controller in this.SCPList)
            {
                // A controller is matched on both channel and site, so a channel id alone does not
                // select controllers of a different site.
                if (controller.Scp.Channel_ID == channelId && controller.Scp.SITE_ID == siteId)
                    controller.Download = true;
                    
            }
        }

        /// <summary>
        ///it is mark by site id.
        /// </summary>
        /// <param name="siteId">the site id</param>
        private void MarkBySite(int siteId)
        {
            // Marks every controller whose SITE_ID equals the given site.
            foreach (var controller in this.SCPList)
            {
                if (controller.Scp.SITE_ID == siteId)
                    controller.Download = true;
            }
        }
        #endregion
    }
}
