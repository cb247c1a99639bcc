/*
 * Maps the dbo.AccessControlReader table to an entity with LINQ to SQL and adds static queries
 * that load readers and sort them into doors, elevators, elevator floors and lock namespaces by
 * joining each reader's ID to Node rows. The static queries also gather the controller, channel
 * and site records and nodes that sit above each reader. Methods that query the database directly
 * each open their own data context in a using block and dispose it before returning. The two
 * Enumerate methods attach the matching Node to each reader's _node field, and EnumerateNdeDetails
 * depends on that, so its input must come from EnumerateNde or another path that fills _node. A
 * reader's kind is worked out in two ways: NamespaceId and the IsDoor family test Reader_Cfg_ID
 * ranges, while AcrType and the list queries check which Node namespace holds a node with the
 * reader's ID.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;
using System.Linq.Expressions;
using TelmeVan.Properties;
using TelmeVanResources = TelmeVan.Properties.Resources;

namespace TelmeVan.Premisys
{
	/// <summary>
	/// Entity for one reader row. NamespaceId and Id override AccessUIBase members, and the class
	/// implements both change-notification interfaces so that a LINQ to SQL DataContext can track
	/// edits made through the setters.
	/// </summary>
	[Table(Name="dbo.AccessControlReader")]
	public class AccessControlReader : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// One shared args instance is passed with every PropertyChanging event, so the setters
		/// allocate nothing for the before-change notification.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		/// <summary>
		/// Cache for the NamespaceId getter. It has no Column mapping, so it starts at zero on
		/// every instance, whether loaded or new, and no query ever fills it.
		/// </summary>
		private short _namespaceId;
		/// <summary>
		/// Storage field for the primary key. LINQ to SQL writes these underscore fields straight
		/// from query results through the Storage setting on each Column, so loading a row raises
		/// no change events.
		/// </summary>
		private short _ACR_ID;
		/// <summary>
		/// Holds the value whose ranges NamespaceId, IsDoor, IsElevator and IsTelarisReader test. A
		/// null value falls inside none of those ranges.
		/// </summary>
		private Nullable<short> _Reader_Cfg_ID;
		private Nullable<short> _Mercury_ACR_Index;
		private Nullable<short> _Pair_ACR_ID;
		private Nullable<short> _Strike_Min_Time;
		private Nullable<short> _Strike_Max_Time;
		private Nullable<short> _StrikeMode_ID;
		private Nullable<short> _Door_Hold_Open_Time;
		private Nullable<short> _Alt_Reader_Cfg_ID;
		private Nullable<short> _Anti_Passback_Mode_ID;
		private Nullable<short> _Anti_Passback_Area_In_ID;
		private Nullable<short> _Anti_Passback_Area_to_ID;
		private Nullable<short> _AcrControlFlags;
		private Nullable<short> _Offline_Mode_ID;
		private Nullable<short> _Default_Mode_ID;
		private Nullable<short> _LEDMode_ID;
		private Nullable<short> _Pre_Held_Open_Alarm;
		private Nullable<short> _Anti_Passback_Delay;
		private Nullable<short> _ADA_Door_Strike_Time;
		private Nullable<short> _ADA_Door_Hold_Open_Time;
		private Nullable<short> _Strike_SIO_ID;
		private Nullable<short> _Door_SIO_ID;
		private Nullable<short> _REX0_SIO_ID;
		private Nullable<short> _REX1_SIO_ID;
		private Nullable<short> _Alt_Reader_SIO_ID;
		private Nullable<short> _CDFormatFlag;
		private Nullable<short> _Alt_Reader_Reader_ID;
		private Nullable<short> _REX1_Input_ID;
		private Nullable<short> _REX0_Input_ID;
		private Nullable<short> _Door_Input_ID;
		private Nullable<short> _Strike_Output_ID;
		/// <summary>
		/// Joined against Readers.Reader_ID in AcrToSioTypeList to reach the SIO that hosts this
		/// reader.
		/// </summary>
		private Nullable<short> _Reader_Reader_ID;
		private Nullable<short> _Reader_SIO_ID;
		/// <summary>
		/// Links the reader to its controller. ReadWithDetails and EnumerateDetails start their
		/// site chain from it, and the two Find methods require it to match along with ACR_ID.
		/// </summary>
		private Nullable<short> _SCP_ID;
		private Nullable<short> _RexTimeZoneMask;
		private Nullable<short> _RexTimeZoneMaskLast;
		/// <summary>
		/// Nullable flag; FindUseFirstCardDoorUnlock reads null as false.
		/// </summary>
		private Nullable<bool> _IsFirstCardUnlock;
		private Nullable<short> _AssociatedTimeZoneID;
		private Nullable<bool> _GenerateAlarmTransaction;
		private short _ReaderFlags;
		private bool _RackVideoRecording;
		private string _LockIdentifier;
		private bool _BeeperEnabled;
		private bool _DstEnabled;
		private string _TimeZoneRegionId;
		private short _LockCardFormat;
		private short _LockUpdateFrequency;
		private bool _UpdateFirmware;
		private string _HardwareName;
		private Nullable<short> _EngageType;
		private bool _BlinkIntLed;
		private bool _RapidBlink;
		private int _EngageCommandSequence;
		private Nullable<int> _DoorId;
		private int _ReaderSensitivity;
		private short _ExtFeatureType;
		private bool _OsdpLinked;
		private long _SuppressedAlerts;
		private bool _GenerateInvalidCardAudits;
		private short _StrikeFollowerPulse;
		private short _StrikeFollowerDelay;
		private bool _IsCheckInReader;
		private bool _IsExemptFromCheckIn;

        /// <summary>
        /// The result is cached in _namespaceId once it is above zero. A result of zero or below,
        /// such as the -1 that GetNdeNamespaceId gives when no lock node exists, is worked out
        /// again on the next read. Setting Reader_Cfg_ID does not clear the cache, so a reader
        /// whose configuration changes after a positive value was cached keeps the earlier
        /// namespace.
        /// </summary>
        public override short NamespaceId
        {
            get
            {
                if(_namespaceId > 0)
                {
                    return _namespaceId;
                }
                //DOORS
                if(Reader_Cfg_ID < 4)
                {
                    _namespaceId = (short)TelmeVan.Premisys.Node.NamespaceID.eDoor;
                    return _namespaceId;
                }
                //ELEVATORS
                if(Reader_Cfg_ID == 4 || Reader_Cfg_ID == 5)
                {
                    _namespaceId = (short)TelmeVan.Premisys.Node.NamespaceID.eElevator;
                    return _namespaceId;
                }
                //ELEVATOR FLOORS
                if(Reader_Cfg_ID > 9 && Reader_Cfg_ID < 13)
                {
                    _namespaceId = (short)TelmeVan.Premisys.Node.NamespaceID.eElevator_Floor;
                    return _namespaceId;
                }
                //NDE LOCKS
                if(Reader_Cfg_ID == 13)
                {
                    _namespaceId = GetNdeNamespaceId();
                    return _namespaceId;
                }

                // Reached for null, for 6 to 9 and for values above 13. The field is left
                // unchanged, so a new instance returns zero.
                return _namespaceId;
            }
        }

        /// <summary>
        /// Returns the ACR_ID primary key, the same value the queries here match against
        /// Node.Node_ID.
        /// </summary>
        public override short Id
        {
            get { return ACR_ID; }
        }

        /// <summary>
        /// Uses the same below-4 rule as NamespaceId's door branch. A null Reader_Cfg_ID gives
        /// false.
        /// </summary>
        public bool IsDoor()
        {
            return Reader_Cfg_ID < 4;
        }

        /// <summary>
        /// True only for 4 and 5, which matches NamespaceId's elevator branch and the static
        /// IsElevator query.
        /// </summary>
        public bool IsElevator()
        {
            return Reader_Cfg_ID > 3 && Reader_Cfg_ID < 6;
        }

        /// <summary>
        /// True for 10, 11 and 12, the same range that NamespaceId maps to eElevator_Floor.
        /// </summary>
        public bool IsTelarisReader()
        {
            return Reader_Cfg_ID > 9 && Reader_Cfg_ID < 13;
        }

        /// <summary>
        /// The values are implicit: Door 0, Elevator 1, RalvariaReader 2, Unknown 3, NdeLock 4.
        /// Inserting a member shifts the numbers of those after it.
        /// </summary>
        public enum ACRType
        {
            Door,
            Elevator,
            RalvariaReader,
            Unknown,
            NdeLock,
        }

        /// <summary>
        /// Ignores Reader_Cfg_ID and decides only from the namespace in which a node with ACR_ID is
        /// found. It repeats the lookups on every read and caches nothing.
        /// </summary>
        public ACRType AcrType
        {
            get
            {
                var acrType = ACRType.Unknown;
                // Door is tried first, then elevator, then the lock namespaces. If one ID has
                // nodes in several namespaces, the earliest in this order decides the type.
                var node = Node.GetNode((short)Node.NamespaceID.eDoor, ACR_ID) ??
                           Node.GetNode((short)Node.NamespaceID.eElevator, ACR_ID);
                if (node == null)
                {
                    // Runs up to seven more lookups, so a reader with no node costs nine in total.
                    // eResidentDoor and eExecutiveSeries are not among the namespaces tried here,
                    // unlike EnumerateNde's list.
                    node = Node.GetNode((short) Node.NamespaceID.eElevator_Floor, ACR_ID) ??
                               Node.GetNode((short) Node.NamespaceID.eSchlageENLock, ACR_ID) ??
                               Node.GetNode((short) Node.NamespaceID.eAssaAbloy, ACR_ID) ??
                               Node.GetNode((short) Node.NamespaceID.eAurora, ACR_ID) ??
                               Node.GetNode((short) Node.NamespaceID.eLcnLock, ACR_ID) ??
                               Node.GetNode((short) Node.NamespaceID.eSchlageNdl, ACR_ID) ??
                               Node.GetNode((short) Node.NamespaceID.eSallisPort, ACR_ID);
                }
                // When every lookup returned null, the Unknown default stands.
                if (node != null)
                {
                    switch (node.NameSpace_ID)
                    {
                        case (short) Node.NamespaceID.eDoor:
                            {
                                acrType = ACRType.Door;
                                break;
                            }
                        case (short) Node.NamespaceID.eElevator:
                            {
                                acrType = ACRType.Elevator;
                                break;
                            }
                        case (short) Node.NamespaceID.eElevator_Floor:
                            {
                                acrType = ACRType.RalvariaReader;
                                break;
                            }
                        // The six lock namespaces all map to NdeLock. Any other namespace on the
                        // found node leaves the result Unknown.
                        default:
                            {
                                if (node.NameSpace_ID == (int) Node.NamespaceID.eSchlageENLock ||
                                    node.NameSpace_ID == (int) Node.NamespaceID.eSchlageNdl ||
                                    node.NameSpace_ID == (int) Node.NamespaceID.eLcnLock ||
                                    node.NameSpace_ID == (int) Node.NamespaceID.eAurora ||
                                    node.NameSpace_ID == (int) Node.NamespaceID.eAssaAbloy ||
                                    node.NameSpace_ID == (int) Node.NamespaceID.eSallisPort)
                                {
                                    acrType = ACRType.NdeLock;
                                }
                                break;
                            }
                    }
                }
                return acrType;
            }
        }

        /// <summary>
        /// Returns null when no row has this ID. SingleOrDefault throws on more than one match,
        /// which the primary key on ACR_ID rules out.
        /// </summary>
        public static AccessControlReader Read(short acrId)
		{
			AccessControlReader reader = null;
			// The wrapper's context is disposed at the end of the block, so the returned entity is
			// no longer tracked by a live context.
			using (var dataContext = PremisysDataContextWrapper.DataContext)
			{
				// The explicit Expression cast selects the IQueryable overload, so the ID filter
				// runs in SQL instead of loading every reader.
				reader = dataContext.AccessControlReaders.SingleOrDefault((Expression<Func<AccessControlReader, bool>>) (acr => acr.ACR_ID == acrId));
			}
			return reader;
		}

	    /// <summary>
	    /// The int is narrowed with a plain cast. In an unchecked context, values outside the short
	    /// range wrap, so 32768 becomes -32768 and that ID is looked up instead.
	    /// </summary>
	    public static AccessControlReader Read(int acrId)
		{
		    return Read((short) acrId);
		}

        /// <summary>
        /// Counts ElevatorFloors rows for the reader. Selecting FloorNumber does not change the
        /// count, duplicates are included, and an unknown ID gives zero.
        /// </summary>
        public static int FloorCount(short acrId)
        {
            int count = 0;
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                count = dataContext.ElevatorFloors.Where(floors => floors.ACR_ID == acrId).Select(floors => floors.FloorNumber).Count();
            }
            return count;            
        }

		public static List<AccessControlReader> Doors
		{
			get
			{
			    var acrs = new List<AccessControlReader>();
				using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					// Picks readers joined to a Node with the same ID in the eDoor namespace. This
					// selects doors by namespace, not by Reader_Cfg_ID as IsDoor does, and a
					// reader with two such nodes appears twice.
					var query = (from acr in dataContext.AccessControlReaders
                                join node in dataContext.Nodes on acr.ACR_ID equals node.Node_ID
                                where node.NameSpace_ID == (short)Node.NamespaceID.eDoor
					             select acr);
				    // Any and ToList each run the query, so a non-empty result costs two round
				    // trips. An empty result returns the fresh empty list, never null.
				    if (query.Any())
				    {
				        acrs = query.ToList();
				    }
				}
                return acrs;
			}
		}

        public static List<AccessControlReader> Elevators
        {
            get
            {
                var acrs = new List<AccessControlReader>();
                using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Same join and filter as Doors, applied to the eElevator namespace.
                    var query = (from acr in dataContext.AccessControlReaders
                                 join node in dataContext.Nodes on acr.ACR_ID equals node.Node_ID
                                 where node.NameSpace_ID == (short)Node.NamespaceID.eElevator
                                 select acr);
                    // As in Doors, an empty result keeps the new empty list instead of null.
                    if (query.Any())
                    {
                        acrs = query.ToList();
                    }
                }
                return acrs;
            }
        }

        /// <summary>
        /// Loads every reader and all nodes in the door, elevator and elevator-floor namespaces,
        /// then keeps each reader that has a node with the same ID and stores that node in its
        /// _node field.
        /// </summary>
        public static List<AccessControlReader> EnumerateDoorsElevatorsRalvaria()
        {
            var acrs = new List<AccessControlReader>();
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var acrList = dataContext.AccessControlReaders.ToList();
                var nodes = Node.Enumerate(new List<short> { (short)Node.NamespaceID.eDoor, (short)Node.NamespaceID.eElevator, (short)Node.NamespaceID.eElevator_Floor });
                foreach (var acr in acrList)
                {
                    // Matching is by ID alone across the three namespaces, so if one ID has nodes
                    // in two of them, the first in the enumerated list is attached. The search is
                    // linear, so the work grows with readers times nodes.
                    acr._node = nodes.FirstOrDefault(n => n.Node_ID == acr.ACR_ID);
                    // Readers without a node are dropped, so every reader returned has a non-null
                    // _node.
                    if (acr._node != null)
                    {
                        acrs.Add(acr);
                    }
                }
            }
            return acrs;
        }

        /// <summary>
        /// Uses the same match-and-attach pattern as EnumerateDoorsElevatorsRalvaria, over the lock
        /// namespaces. Its output, with _node filled, is the input that EnumerateNdeDetails
        /// expects.
        /// </summary>
        public static List<AccessControlReader> EnumerateNde()
        {
            var acrs = new List<AccessControlReader>();
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var acrList = dataContext.AccessControlReaders.ToList();
                // This list adds eResidentDoor and eExecutiveSeries to the six lock namespaces
                // that AcrType recognises.
                IList<short> ndeNamespaceIds = new List <short>
                {
                    (short)Node.NamespaceID.eSchlageNdl,
                    (short)Node.NamespaceID.eSchlageENLock,
                    (short)Node.NamespaceID.eLcnLock,
                    (short)Node.NamespaceID.eAurora,
                    (short)Node.NamespaceID.eResidentDoor,
                    (short)Node.NamespaceID.eExecutiveSeries,
                    (short)Node.NamespaceID.eAssaAbloy,
                    (short)Node.NamespaceID.eSallisPort
                };
                var nodes = Node.Enumerate(ndeNamespaceIds.ToList());
                foreach (var acr in acrList)
                {
                    // Same linear first-match-by-ID rule as in EnumerateDoorsElevatorsRalvaria. A
                    // reader left with a null _node is not returned.
                    acr._node = nodes.FirstOrDefault(n => n.Node_ID == acr.ACR_ID);
                    if (acr._node != null)
                    {
                        acrs.Add(acr);
                    }
                }
            }
            return acrs;
        }

	    /// <summary>
	    /// Plain holder for one reader and the nodes above it. The controller-based builders fill
	    /// Site, Channel and Controller, any of which may be null. EnumerateNdeDetails leaves
	    /// Channel null and may leave Controller null.
	    /// </summary>
	    public class Details
        {
            public AccessControlReader ACR { get; set; }

            public Node Site { get; set; }

            public Node Channel { get; set; }

            public Node Controller { get; set; }

            /// <summary>
            /// Returns empty when no reader is set, or when Site or its Name is null. Reading
            /// ACR.NamespaceId can query the Nodes table for a configuration-13 reader whose
            /// namespace is not cached yet.
            /// </summary>
            public string SiteName()
            {
                if (ACR == null)
                {
                    return string.Empty;
                }
                // Resident-door readers get the resource label instead of Site.Name.
                // EnumerateNdeDetails gives such readers a new, blank Node as Site.
                return ACR.NamespaceId == (short) Node.NamespaceID.eResidentDoor
                    ? TelmeVanResources.ResidentDoorSiteLabel
                    : Site?.Name ?? string.Empty;
            }
        }

        /// <summary>
        /// Follows the reader to its controller by SCP_ID, the controller to its channel by
        /// Channel_ID and the channel to its site by SITE_ID, then looks up the Node for each. The
        /// result holds one entry keyed by ACR_ID, or none when any record in that chain is
        /// missing.
        /// </summary>
        public static Dictionary<short, Details> ReadWithDetails(short acrID)
        {
            var result = new Dictionary<short, Details>();
            // Sites, channels, controllers and their nodes are all loaded before the reader is
            // read, even when the reader turns out not to exist.
            var sites = Site.Enumerate();
            var channels = Channel.Enumerate();
            var scps = SCP.Enumerate();
            var nodes = Node.Enumerate(new List<short> { (short)Node.NamespaceID.eScp, (short)Node.NamespaceID.eChannel, (short)Node.NamespaceID.eSite });
            var acr = Read(acrID);

            // A null SCP_ID never equals a controller ID, so such a reader ends in an empty
            // result. Read returns null for an unknown acrID, which also gives an empty result.
            var controller = acr == null ? null : scps.FirstOrDefault(scp => scp.SCP_ID == acr.SCP_ID);
            if (controller != null)
            {
                // A missing node does not stop the chain; only the record lookups decide whether
                // an entry is made. Controller, Channel or Site in the entry may therefore still
                // be null.
                var controllerNode = nodes.FirstOrDefault(n => n.NameSpace_ID == (short) Node.NamespaceID.eScp && n.Node_ID == controller.SCP_ID);
                var channel = channels.FirstOrDefault(chn => chn.Channel_ID == controller.Channel_ID);
                if (channel != null)
                {
                    var channelNode = nodes.FirstOrDefault(n => n.NameSpace_ID == (short) Node.NamespaceID.eChannel && n.Node_ID == channel.Channel_ID);
                    var site = sites.FirstOrDefault(s=> s.SITE_ID == channel.SITE_ID);
                    if (site != null)
                    {
                        var siteNode = nodes.FirstOrDefault(n => n.NameSpace_ID == (short)Node.NamespaceID.eSite && n.Node_ID == site.SITE_ID);
                        // Reached only when the controller, channel and site records all exist.
                        result.Add(acr.ACR_ID,
                            new Details
                            {
                                ACR = acr,
                                Channel = channelNode,
                                Controller = controllerNode,
                                Site = siteNode
                            });
                    }
                }
            }
           return result;
        }

        /// <summary>
        /// Runs the same chain as ReadWithDetails for each reader in the list, loading the lookup
        /// tables once for the whole list. Readers with no controller, channel or site record are
        /// left out rather than causing a failure.
        /// </summary>
        public static Dictionary<short, Details> EnumerateDetails(List<AccessControlReader> acrs)
        {
            var result = new Dictionary<short, Details>();
            var sites = Site.Enumerate();
            var channels = Channel.Enumerate();
            var scps = SCP.Enumerate();
            var nodes = Node.Enumerate(new List<short> { (short)Node.NamespaceID.eScp, (short)Node.NamespaceID.eChannel, (short)Node.NamespaceID.eSite });

            // An empty list returns an empty dictionary.
            foreach (var acr in acrs)
            {
                // A reader whose SCP_ID names no loaded controller is skipped.
                var controller = scps.FirstOrDefault(scp => scp.SCP_ID == acr.SCP_ID);
                if (controller != null)
                {
                    var controllerNode =
                        nodes.FirstOrDefault(n => n.NameSpace_ID == (short) Node.NamespaceID.eScp && n.Node_ID == controller.SCP_ID);
                    var channel = channels.FirstOrDefault(chn => chn.Channel_ID == controller.Channel_ID);
                    if (channel != null)
                    {
                        var channelNode =
                            nodes.FirstOrDefault(
                                n => n.NameSpace_ID == (short) Node.NamespaceID.eChannel && n.Node_ID == channel.Channel_ID);
                        var site = sites.FirstOrDefault(s => s.SITE_ID == channel.SITE_ID);
                        if (site != null)
                        {
                            var siteNode = nodes.FirstOrDefault(n => n.NameSpace_ID == (short) Node.NamespaceID.eSite && n.Node_ID == site.SITE_ID);
                            // Add throws ArgumentException if acrs holds the same ACR_ID twice.
                            result.Add(acr.ACR_ID,
                                new Details
                                {
                                    ACR = acr,
                                    Channel = channelNode,
                                    Controller = controllerNode,
                                    Site = siteNode
                                });
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Finds each lock reader's site by walking parent links in the Node data instead of the
        /// controller chain. Every reader must already have _node set, as EnumerateNde does; a null
        /// _node throws NullReferenceException at the switch.
        /// </summary>
        public static Dictionary<short, Details> EnumerateNdeDetails(List<AccessControlReader> acrs)
        {
            var result = new Dictionary<short, Details>();
            // Only adaptor-panel, LCN-gateway and Schlage-gateway nodes are loaded. The switch
            // below looks up the first two.
            var nodes = Node.Enumerate(new List<short>
                {
                    (short) Node.NamespaceID.eAdaptorPanel,
                    (short) Node.NamespaceID.eLcnGateway,
                    (short) Node.NamespaceID.eSchlageGateway
                });

            foreach (var acr in acrs)
            {
                Node nodeSite = null;
                Node gatewayNode = null;

                switch (acr._node.NameSpace_ID)
                {
                    // An EN lock's parent node is taken directly as its adaptor-panel site, so
                    // Controller stays null for it.
                    case (short) Node.NamespaceID.eSchlageENLock:
                    {
                        nodeSite = nodes.FirstOrDefault(s => s.NameSpace_ID == (short) Node.NamespaceID.eAdaptorPanel &&
                                                             s.Node_ID == acr._node.Parent_Node_ID);
                        break;
                    }
                    case (short) Node.NamespaceID.eResidentDoor:
                    {
                        // Since this is a standalone panel, there is no site node to find.
                        nodeSite = new Node();
                        break;
                    }
                    // These five namespaces go through a gateway. The lock's parent must be an
                    // eLcnGateway node, and that gateway's parent must be an adaptor panel. If
                    // either link is missing, nodeSite stays null and the reader is dropped.
                    case (short) Node.NamespaceID.eLcnLock:
                    case (short) Node.NamespaceID.eAurora:
                    case (short) Node.NamespaceID.eSchlageNdl:
                    case (short) Node.NamespaceID.eAssaAbloy:
                    case (short) Node.NamespaceID.eSallisPort:
                    {
                        gatewayNode = nodes.FirstOrDefault(s => s.NameSpace_ID == (int) Node.NamespaceID.eLcnGateway &&
                                                                s.Node_ID == acr._node.Parent_Node_ID);
                        if (gatewayNode != null)
                        {
                            nodeSite = nodes.FirstOrDefault(s => s.NameSpace_ID == (short) Node.NamespaceID.eAdaptorPanel &&
                                                                 s.Node_ID == gatewayNode.Parent_Node_ID);
                        }
                        break;
                    }
                }

                // Readers in namespaces with no case, such as eExecutiveSeries, keep a null
                // nodeSite and are left out. Add throws on a duplicate ACR_ID.
                if (nodeSite != null)
                {
                    result.Add(acr.ACR_ID,
                    new Details
                    {
                        ACR = acr,
                        Site = nodeSite,
                        Controller = gatewayNode,
                    });
                }
            }
            return result;
        }

		/// <summary>
		/// Returns false for an unknown ID or a null Reader_Cfg_ID, because SQL excludes nulls from
		/// the comparison. ACR_ID is the key, so the count is only ever zero or one.
		/// </summary>
		public static bool IsDoor(short acrId)
		{
		    var isDoor = false;
			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
			    // Matches configurations below 4, the same range as the instance IsDoor and the
			    // eDoor branch of NamespaceId.
			    var count = dataContext.AccessControlReaders.Where(acr => acr.ACR_ID == acrId).Where(acr => acr.Reader_Cfg_ID < 4).Count();
			    if (count == 1)
			    {
			        isDoor = true;
			    }
			}
		    return isDoor;
		}

		/// <summary>
		/// Database counterpart of the instance IsElevator: true only when the row exists with
		/// Reader_Cfg_ID 4 or 5.
		/// </summary>
		public static bool IsElevator(short acrId)
		{
		    var isElevator = false;
			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
			    var count = dataContext.AccessControlReaders.Where(acr => acr.ACR_ID == acrId).Where(acr => acr.Reader_Cfg_ID >= 4).Where(acr => acr.Reader_Cfg_ID < 6).Count();
			    if (count == 1)
			    {
			        isElevator = true;
			    }
			}
		    return isElevator;
		}

		/// <summary>
		/// Counts readers joined to a door or elevator node; elevator floors and lock namespaces
		/// are excluded. A reader with nodes under both namespaces is counted twice.
		/// </summary>
		public static int Count
		{
			get
			{
			    var count = 0;
				using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					var acrList = from acr in dataContext.AccessControlReaders
					      join node in dataContext.Nodes on acr.ACR_ID equals node.Node_ID
					      where node.NameSpace_ID == (short) Node.NamespaceID.eElevator || node.NameSpace_ID == (short) Node.NamespaceID.eDoor
					      select acr;
				    count = acrList.Count();
				}
                return count;
			}
		}

        /// <summary>
        /// Returns null both when no reader matches the ACR_ID and SCP_ID pair and when the
        /// matching row's AssociatedTimeZoneID is null, so callers cannot tell these two cases
        /// apart.
        /// </summary>
        public static short? FindDoorTimeZoneID(int acrId, int scpId)
        {
            short? associatedTimeZoneID = null;
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The int arguments are compared with the short columns after widening, so values
                // outside the short range match nothing.
                AccessControlReader acr = dataContext.AccessControlReaders.FirstOrDefault(acr_ => acr_.ACR_ID == acrId && acr_.SCP_ID == scpId);
                if (acr != null)
                {
                    associatedTimeZoneID = acr.AssociatedTimeZoneID;
                }
            }
            return associatedTimeZoneID;
        }

        /// <summary>
        /// False when the pair matches no row or when IsFirstCardUnlock is null; true only for a
        /// stored true.
        /// </summary>
        public static bool FindUseFirstCardDoorUnlock(int acrId, int scpId)
        {
            var useFirstUnlock = false;
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                AccessControlReader acr = dataContext.AccessControlReaders.FirstOrDefault(acr_ => acr_.ACR_ID == acrId && acr_.SCP_ID == scpId);
                if (acr != null)
                {
                    useFirstUnlock = acr.IsFirstCardUnlock.HasValue ? acr.IsFirstCardUnlock.Value : false;
                }
            }
            return useFirstUnlock;
        }

		/// <summary>
		/// Maps each reader to the type of the SIO whose Readers row carries the reader's
		/// Reader_Reader_ID, joining SIO to Reader by SIO_ID and Reader to reader by Reader_ID.
		/// Readers with a null or unmatched Reader_Reader_ID are absent from the map.
		/// </summary>
		public static Dictionary<short, Nullable<short>> AcrToSioTypeList()
		{
			Dictionary<short, Nullable<short>> dictionary;
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// The join runs in SQL and ToDictionary builds the map in memory. ToDictionary
				// throws ArgumentException if one ACR_ID comes back more than once, for example
				// when two Readers rows share the reader's Reader_ID.
				dictionary = (from a in
					 (from sio in dataContext.SIOs
						  join rdr in dataContext.Readers on sio.SIO_ID equals rdr.SIO_ID
						  select new
						  {
							  sio = sio,
							  rdr = rdr
						  })
					 join accessControlReader in dataContext.AccessControlReaders on a.rdr.Reader_ID equals
						 accessControlReader.Reader_Reader_ID
					 select new
					 {
						 ACR_ID = accessControlReader.ACR_ID,
						 SIOType_ID = a.sio.SIOType_ID
					 }).ToDictionary(a => a.ACR_ID, b => b.SIOType_ID);
			}
			return dictionary;
		}

		/// <summary>
		/// The argument is matched against Readers.Reader_ID, not ACR_ID. The method returns the
		/// type of the SIO hosting that reader, or null when no Readers row has that ID.
		/// </summary>
		public static Nullable<short> AcrToSioType(short readerId)
		{
			Nullable<short> sIOType_ID;
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				sIOType_ID = (from sio in dataContext.SIOs
					join rdr in dataContext.Readers on sio.SIO_ID equals rdr.SIO_ID
					where rdr.Reader_ID == readerId
					select sio.SIOType_ID).FirstOrDefault<short?>();
			}
			return  sIOType_ID;
		}

		/// <summary>
		/// LINQ to SQL needs a public parameterless constructor to build entities from rows, and it
		/// then fills the Storage fields directly.
		/// </summary>
		public AccessControlReader()
		{
		}

		/// <summary>
		/// Returns the namespace of the first Node whose ID equals _ACR_ID and whose namespace is
		/// one of seven lock namespaces, or -1 when none matches. NamespaceId does not cache -1, so
		/// such a reader queries again on every read.
		/// </summary>
		private short GetNdeNamespaceId()
	    {
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The projection and the filtered FirstOrDefault below compose into one SQL query
                // that returns only the ID and namespace columns.
                var namespaceIdNodes = dataContext.Nodes.Select(s => new { s.Node_ID, s.NameSpace_ID });
                // eExecutiveSeries is not in this list, unlike EnumerateNde's, so a node in that
                // namespace is not found here.
                var nodeInfo = namespaceIdNodes.FirstOrDefault(s => s.Node_ID == _ACR_ID && (s.NameSpace_ID == (short)Node.NamespaceID.eSchlageNdl ||
                                                                                                                s.NameSpace_ID ==
                                                                                                                (short)Node.NamespaceID.eLcnLock ||
                                                                                                                s.NameSpace_ID ==
                                                                                                                (short)Node.NamespaceID.eAurora ||
                                                                                                                s.NameSpace_ID ==
                                                                                                                (short)Node.NamespaceID.eSchlageENLock ||
                                                                                                                s.NameSpace_ID ==
                                                                                                                (short)Node.NamespaceID.eResidentDoor ||
                                                                                                                s.NameSpace_ID ==
                                                                                                                (short)Node.NamespaceID.eAssaAbloy ||
                                                                                                                s.NameSpace_ID ==
                                                                                                                (short)Node.NamespaceID.eSallisPort));
                return nodeInfo != null ? nodeInfo.NameSpace_ID : (short) -1;
            }
        }

		/// <summary>
		/// Primary key. Each mapped setter follows the same pattern: it skips an equal value,
		/// raises PropertyChanging, stores into the Storage field, then raises PropertyChanged with
		/// the property name. This lets a tracking DataContext copy the old value before it is
		/// overwritten.
		/// </summary>
		[Column(Storage="_ACR_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ACR_ID
		{
			get { return this._ACR_ID; }
			set
			{
				if ((this._ACR_ID != value))
				{
					this.SendPropertyChanging();
					this._ACR_ID = value;
					this.SendPropertyChanged("ACR_ID");
				}
			}
		}
		
		/// <summary>
		/// Setting this does not reset the _namespaceId cache, so NamespaceId keeps its earlier
		/// value once that value was above zero. The IsDoor family reads this property fresh on
		/// each call.
		/// </summary>
		[Column(Storage="_Reader_Cfg_ID", DbType="SmallInt")]
		public Nullable<short> Reader_Cfg_ID
		{
			get { return this._Reader_Cfg_ID; }
			set
			{
				// Nullable inequality treats two nulls as equal, so assigning null over null
				// raises no events.
				if ((this._Reader_Cfg_ID != value))
				{
					this.SendPropertyChanging();
					this._Reader_Cfg_ID = value;
					this.SendPropertyChanged("Reader_Cfg_ID");
				}
			}
		}
		
		[Column(Storage="_Mercury_ACR_Index", DbType="SmallInt")]
		public Nullable<short> Mercury_ACR_Index
		{
			get { return this._Mercury_ACR_Index; }
			set
			{
				if ((this._Mercury_ACR_Index != value))
				{
					this.SendPropertyChanging();
					this._Mercury_ACR_Index = value;
					this.SendPropertyChanged("Mercury_ACR_Index");
				}
			}
		}
		
		[Column(Storage="_Pair_ACR_ID", DbType="SmallInt")]
		public Nullable<short> Pair_ACR_ID
		{
			get { return this._Pair_ACR_ID; }
			set
			{
				if ((this._Pair_ACR_ID != value))
				{
					this.SendPropertyChanging();
					this._Pair_ACR_ID = value;
					this.SendPropertyChanged("Pair_ACR_ID");
				}
			}
		}
		
		[Column(Storage="_Strike_Min_Time", DbType="SmallInt")]
		public Nullable<short> Strike_Min_Time
		{
			get { return this._Strike_Min_Time; }
			set
			{
				if ((this._Strike_Min_Time != value))
				{
					this.SendPropertyChanging();
					this._Strike_Min_Time = value;
					this.SendPropertyChanged("Strike_Min_Time");
				}
			}
		}
		
		[Column(Storage="_Strike_Max_Time", DbType="SmallInt")]
		public Nullable<short> Strike_Max_Time
		{
			get { return this._Strike_Max_Time; }
			set
			{
				if ((this._Strike_Max_Time != value))
				{
					this.SendPropertyChanging();
					this._Strike_Max_Time = value;
					this.SendPropertyChanged("Strike_Max_Time");
				}
			}
		}
		
		[Column(Storage="_StrikeMode_ID", DbType="SmallInt")]
		public Nullable<short> StrikeMode_ID
		{
			get { return this._StrikeMode_ID; }
			set
			{
				if ((this._StrikeMode_ID != value))
				{
					this.SendPropertyChanging();
					this._StrikeMode_ID = value;
					this.SendPropertyChanged("StrikeMode_ID");
				}
			}
		}
		
		[Column(Storage="_Door_Hold_Open_Time", DbType="SmallInt")]
		public Nullable<short> Door_Hold_Open_Time
		{
			get { return this._Door_Hold_Open_Time; }
			set
			{
				if ((this._Door_Hold_Open_Time != value))
				{
					this.SendPropertyChanging();
					this._Door_Hold_Open_Time = value;
					this.SendPropertyChanged("Door_Hold_Open_Time");
				}
			}
		}
		
		[Column(Storage="_Alt_Reader_Cfg_ID", DbType="SmallInt")]
		public Nullable<short> Alt_Reader_Cfg_ID
		{
			get { return this._Alt_Reader_Cfg_ID; }
			set
			{
				if ((this._Alt_Reader_Cfg_ID != value))
				{
					this.SendPropertyChanging();
					this._Alt_Reader_Cfg_ID = value;
					this.SendPropertyChanged("Alt_Reader_Cfg_ID");
				}
			}
		}
		
		[Column(Storage="_Anti_Passback_Mode_ID", DbType="SmallInt")]
		public Nullable<short> Anti_Passback_Mode_ID
		{
			get { return this._Anti_Passback_Mode_ID; }
			set
			{
				if ((this._Anti_Passback_Mode_ID != value))
				{
					this.SendPropertyChanging();
					this._Anti_Passback_Mode_ID = value;
					this.SendPropertyChanged("Anti_Passback_Mode_ID");
				}
			}
		}
		
		[Column(Storage="_Anti_Passback_Area_In_ID", DbType="SmallInt")]
		public Nullable<short> Anti_Passback_Area_In_ID
		{
			get { return this._Anti_Passback_Area_In_ID; }
			set
			{
				if ((this._Anti_Passback_Area_In_ID != value))
				{
					this.SendPropertyChanging();
					this._Anti_Passback_Area_In_ID = value;
					this.SendPropertyChanged("Anti_Passback_Area_In_ID");
				}
			}
		}
		
		[Column(Storage="_Anti_Passback_Area_to_ID", DbType="SmallInt")]
		public Nullable<short> Anti_Passback_Area_to_ID
		{
			get { return this._Anti_Passback_Area_to_ID; }
			set
			{
				if ((this._Anti_Passback_Area_to_ID != value))
				{
					this.SendPropertyChanging();
					this._Anti_Passback_Area_to_ID = value;
					this.SendPropertyChanged("Anti_Passback_Area_to_ID");
				}
			}
		}
		
		[Column(Storage="_AcrControlFlags", DbType="SmallInt")]
		public Nullable<short> AcrControlFlags
		{
			get { return this._AcrControlFlags; }
			set
			{
				if ((this._AcrControlFlags != value))
				{
					this.SendPropertyChanging();
					this._AcrControlFlags = value;
					this.SendPropertyChanged("AcrControlFlags");
				}
			}
		}
		
		[Column(Storage="_Offline_Mode_ID", DbType="SmallInt")]
		public Nullable<short> Offline_Mode_ID
		{
			get { return this._Offline_Mode_ID; }
			set
			{
				if ((this._Offline_Mode_ID != value))
				{
					this.SendPropertyChanging();
					this._Offline_Mode_ID = value;
					this.SendPropertyChanged("Offline_Mode_ID");
				}
			}
		}
		
		[Column(Storage="_Default_Mode_ID", DbType="SmallInt")]
		public Nullable<short> Default_Mode_ID
		{
			get { return this._Default_Mode_ID; }
			set
			{
				if ((this._Default_Mode_ID != value))
				{
					this.SendPropertyChanging();
					this._Default_Mode_ID = value;
					this.SendPropertyChanged("Default_Mode_ID");
				}
			}
		}
		
		[Column(Storage="_LEDMode_ID", DbType="SmallInt")]
		public Nullable<short> LEDMode_ID
		{
			get { return this._LEDMode_ID; }
			set
			{
				if ((this._LEDMode_ID != value))
				{
					this.SendPropertyChanging();
					this._LEDMode_ID = value;
					this.SendPropertyChanged("LEDMode_ID");
				}
			}
		}
		
		[Column(Storage="_Pre_Held_Open_Alarm", DbType="SmallInt")]
		public Nullable<short> Pre_Held_Open_Alarm
		{
			get { return this._Pre_Held_Open_Alarm; }
			set
			{
				if ((this._Pre_Held_Open_Alarm != value))
				{
					this.SendPropertyChanging();
					this._Pre_Held_Open_Alarm = value;
					this.SendPropertyChanged("Pre_Held_Open_Alarm");
				}
			}
		}
		
		[Column(Storage="_Anti_Passback_Delay", DbType="SmallInt")]
		public Nullable<short> Anti_Passback_Delay
		{
			get { return this._Anti_Passback_Delay; }
			set
			{
				if ((this._Anti_Passback_Delay != value))
				{
					this.SendPropertyChanging();
					this._Anti_Passback_Delay = value;
					this.SendPropertyChanged("Anti_Passback_Delay");
				}
			}
		}
		
		[Column(Storage="_ADA_Door_Strike_Time", DbType="SmallInt")]
		public Nullable<short> ADA_Door_Strike_Time
		{
			get { return this._ADA_Door_Strike_Time; }
			set
			{
				if ((this._ADA_Door_Strike_Time != value))
				{
					this.SendPropertyChanging();
					this._ADA_Door_Strike_Time = value;
					this.SendPropertyChanged("ADA_Door_Strike_Time");
				}
			}
		}
		
		[Column(Storage="_ADA_Door_Hold_Open_Time", DbType="SmallInt")]
		public Nullable<short> ADA_Door_Hold_Open_Time
		{
			get { return this._ADA_Door_Hold_Open_Time; }
			set
			{
				if ((this._ADA_Door_Hold_Open_Time != value))
				{
					this.SendPropertyChanging();
					this._ADA_Door_Hold_Open_Time = value;
					this.SendPropertyChanged("ADA_Door_Hold_Open_Time");
				}
			}
		}
		
		[Column(Storage="_Strike_SIO_ID", DbType="SmallInt")]
		public Nullable<short> Strike_SIO_ID
		{
			get { return this._Strike_SIO_ID; }
			set
			{
				if ((this._Strike_SIO_ID != value))
				{
					this.SendPropertyChanging();
					this._Strike_SIO_ID = value;
					this.SendPropertyChanged("Strike_SIO_ID");
				}
			}
		}
		
		[Column(Storage="_Door_SIO_ID", DbType="SmallInt")]
		public Nullable<short> Door_SIO_ID
		{
			get { return this._Door_SIO_ID; }
			set
			{
				if ((this._Door_SIO_ID != value))
				{
					this.SendPropertyChanging();
					this._Door_SIO_ID = value;
					this.SendPropertyChanged("Door_SIO_ID");
				}
			}
		}
		
		[Column(Storage="_REX0_SIO_ID", DbType="SmallInt")]
		public Nullable<short> REX0_SIO_ID
		{
			get { return this._REX0_SIO_ID; }
			set
			{
				if ((this._REX0_SIO_ID != value))
				{
					this.SendPropertyChanging();
					this._REX0_SIO_ID = value;
					this.SendPropertyChanged("REX0_SIO_ID");
				}
			}
		}
		
		[Column(Storage="_REX1_SIO_ID", DbType="SmallInt")]
		public Nullable<short> REX1_SIO_ID
		{
			get { return this._REX1_SIO_ID; }
			set
			{
				if ((this._REX1_SIO_ID != value))
				{
					this.SendPropertyChanging();
					this._REX1_SIO_ID = value;
					this.SendPropertyChanged("REX1_SIO_ID");
				}
			}
		}
		
		[Column(Storage="_Alt_Reader_SIO_ID", DbType="SmallInt")]
		public Nullable<short> Alt_Reader_SIO_ID
		{
			get { return this._Alt_Reader_SIO_ID; }
			set
			{
				if ((this._Alt_Reader_SIO_ID != value))
				{
					this.SendPropertyChanging();
					this._Alt_Reader_SIO_ID = value;
					this.SendPropertyChanged("Alt_Reader_SIO_ID");
				}
			}
		}
		
		[Column(Storage="_CDFormatFlag", DbType="SmallInt")]
		public Nullable<short> CDFormatFlag
		{
			get { return this._CDFormatFlag; }
			set
			{
				if ((this._CDFormatFlag != value))
				{
					this.SendPropertyChanging();
					this._CDFormatFlag = value;
					this.SendPropertyChanged("CDFormatFlag");
				}
			}
		}
		
		[Column(Storage="_Alt_Reader_Reader_ID", DbType="SmallInt")]
		public Nullable<short> Alt_Reader_Reader_ID
		{
			get { return this._Alt_Reader_Reader_ID; }
			set
			{
				if ((this._Alt_Reader_Reader_ID != value))
				{
					this.SendPropertyChanging();
					this._Alt_Reader_Reader_ID = value;
					this.SendPropertyChanged("Alt_Reader_Reader_ID");
				}
			}
		}
		
		[Column(Storage="_REX1_Input_ID", DbType="SmallInt")]
		public Nullable<short> REX1_Input_ID
		{
			get { return this._REX1_Input_ID; }
			set
			{
				if ((this._REX1_Input_ID != value))
				{
					this.SendPropertyChanging();
					this._REX1_Input_ID = value;
					this.SendPropertyChanged("REX1_Input_ID");
				}
			}
		}
		
		[Column(Storage="_REX0_Input_ID", DbType="SmallInt")]
		public Nullable<short> REX0_Input_ID
		{
			get { return this._REX0_Input_ID; }
			set
			{
				if ((this._REX0_Input_ID != value))
				{
					this.SendPropertyChanging();
					this._REX0_Input_ID = value;
					this.SendPropertyChanged("REX0_Input_ID");
				}
			}
		}
		
		[Column(Storage="_Door_Input_ID", DbType="SmallInt")]
		public Nullable<short> Door_Input_ID
		{
			get { return this._Door_Input_ID; }
			set
			{
				if ((this._Door_Input_ID != value))
				{
					this.SendPropertyChanging();
					this._Door_Input_ID = value;
					this.SendPropertyChanged("Door_Input_ID");
				}
			}
		}
		
		[Column(Storage="_Strike_Output_ID", DbType="SmallInt")]
		public Nullable<short> Strike_Output_ID
		{
			get { return this._Strike_Output_ID; }
			set
			{
				if ((this._Strike_Output_ID != value))
				{
					this.SendPropertyChanging();
					this._Strike_Output_ID = value;
					this.SendPropertyChanged("Strike_Output_ID");
				}
			}
		}
		
		/// <summary>
		/// Its value drives the join in AcrToSioTypeList; a null here leaves the reader out of that
		/// map.
		/// </summary>
		[Column(Storage="_Reader_Reader_ID", DbType="SmallInt")]
		public Nullable<short> Reader_Reader_ID
		{
			get { return this._Reader_Reader_ID; }
			set
			{
				if ((this._Reader_Reader_ID != value))
				{
					this.SendPropertyChanging();
					this._Reader_Reader_ID = value;
					this.SendPropertyChanged("Reader_Reader_ID");
				}
			}
		}
		
		[Column(Storage="_Reader_SIO_ID", DbType="SmallInt")]
		public Nullable<short> Reader_SIO_ID
		{
			get { return this._Reader_SIO_ID; }
			set
			{
				if ((this._Reader_SIO_ID != value))
				{
					this.SendPropertyChanging();
					this._Reader_SIO_ID = value;
					this.SendPropertyChanged("Reader_SIO_ID");
				}
			}
		}
		
		/// <summary>
		/// FindDoorTimeZoneID and FindUseFirstCardDoorUnlock match on this together with ACR_ID.
		/// Once a change is saved, the detail builders follow the new controller.
		/// </summary>
		[Column(Storage="_SCP_ID", DbType="SmallInt")]
		public Nullable<short> SCP_ID
		{
			get { return this._SCP_ID; }
			set
			{
				if ((this._SCP_ID != value))
				{
					this.SendPropertyChanging();
					this._SCP_ID = value;
					this.SendPropertyChanged("SCP_ID");
				}
			}
		}
		
		[Column(Storage="_RexTimeZoneMask", DbType="SmallInt")]
		public Nullable<short> RexTimeZoneMask
		{
			get { return this._RexTimeZoneMask; }
			set
			{
				if ((this._RexTimeZoneMask != value))
				{
					this.SendPropertyChanging();
					this._RexTimeZoneMask = value;
					this.SendPropertyChanged("RexTimeZoneMask");
				}
			}
		}
		
		[Column(Storage="_RexTimeZoneMaskLast", DbType="SmallInt")]
		public Nullable<short> RexTimeZoneMaskLast
		{
			get { return this._RexTimeZoneMaskLast; }
			set
			{
				if ((this._RexTimeZoneMaskLast != value))
				{
					this.SendPropertyChanging();
					this._RexTimeZoneMaskLast = value;
					this.SendPropertyChanged("RexTimeZoneMaskLast");
				}
			}
		}
		
		/// <summary>
		/// Bit column read as nullable; FindUseFirstCardDoorUnlock turns null into false.
		/// </summary>
		[Column(Storage="_IsFirstCardUnlock", DbType="Bit")]
		public Nullable<bool> IsFirstCardUnlock
		{
			get { return this._IsFirstCardUnlock; }
			set
			{
				if ((this._IsFirstCardUnlock != value))
				{
					this.SendPropertyChanging();
					this._IsFirstCardUnlock = value;
					this.SendPropertyChanged("IsFirstCardUnlock");
				}
			}
		}
		
		/// <summary>
		/// Returned as-is by FindDoorTimeZoneID, null included.
		/// </summary>
		[Column(Storage="_AssociatedTimeZoneID", DbType="SmallInt")]
		public Nullable<short> AssociatedTimeZoneID
		{
			get { return this._AssociatedTimeZoneID; }
			set
			{
				if ((this._AssociatedTimeZoneID != value))
				{
					this.SendPropertyChanging();
					this._AssociatedTimeZoneID = value;
					this.SendPropertyChanged("AssociatedTimeZoneID");
				}
			}
		}
		
		[Column(Storage="_GenerateAlarmTransaction", DbType="Bit")]
		public Nullable<bool> GenerateAlarmTransaction
		{
			get { return this._GenerateAlarmTransaction; }
			set
			{
				if ((this._GenerateAlarmTransaction != value))
				{
					this.SendPropertyChanging();
					this._GenerateAlarmTransaction = value;
					this.SendPropertyChanged("GenerateAlarmTransaction");
				}
			}
		}

	    /// <summary>
	    /// A NOT NULL column mapped to a plain short, so a new entity carries 0 unless it is set
	    /// before insert.
	    /// </summary>
	    [Column(Storage = "_ReaderFlags", DbType = "SmallInt NOT NULL")]
	    public short ReaderFlags
	    {
	        get { return this._ReaderFlags; }
	        set
	        {
	            if ((this._ReaderFlags != value))
	            {
	                this.SendPropertyChanging();
	                this._ReaderFlags = value;
	                this.SendPropertyChanged("ReaderFlags");
	            }
	        }
	    }

	    [Column(Storage = "_RackVideoRecording", DbType = "Bit NOT NULL")]
	    public bool RackVideoRecording
	    {
	        get { return this._RackVideoRecording; }
	        set
	        {
	            if ((this._RackVideoRecording != value))
	            {
	                this.SendPropertyChanging();
	                this._RackVideoRecording = value;
	                this.SendPropertyChanged("RackVideoRecording");
	            }
	        }
	    }

	    /// <summary>
	    /// String setters compare by value with the string != operator, so assigning an equal
	    /// string raises no events.
	    /// </summary>
	    [Column(Storage = "_LockIdentifier", DbType = "NVarChar(255)")]
	    public string LockIdentifier
	    {
	        get { return this._LockIdentifier; }
	        set
	        {
	            if ((this._LockIdentifier != value))
	            {
	                this.SendPropertyChanging();
	                this._LockIdentifier = value;
	                this.SendPropertyChanged("LockIdentifier");
	            }
	        }
	    }

	    [Column(Storage = "_BeeperEnabled", DbType = "Bit NOT NULL")]
	    public bool BeeperEnabled
	    {
	        get { return this._BeeperEnabled; }
	        set
	        {
	            if ((this._BeeperEnabled != value))
	            {
	                this.SendPropertyChanging();
	                this._BeeperEnabled = value;
	                this.SendPropertyChanged("BeeperEnabled");
	            }
	        }
	    }

	    [Column(Storage = "_DstEnabled", DbType = "Bit NOT NULL")]
	    public bool DstEnabled
	    {
	        get { return this._DstEnabled; }
	        set
	        {
	            if ((this._DstEnabled != value))
	            {
	                this.SendPropertyChanging();
	                this._DstEnabled = value;
	                this.SendPropertyChanged("DstEnabled");
	            }
	        }
	    }

	    /// <summary>
	    /// CanBeNull = false marks the column as non-nullable for LINQ to SQL. A new instance holds
	    /// null here until it is set, which a NOT NULL column will not accept on insert.
	    /// </summary>
	    [Column(Storage = "_TimeZoneRegionId", DbType = "NVarChar(48) NOT NULL", CanBeNull = false)]
	    public string TimeZoneRegionId
	    {
	        get { return this._TimeZoneRegionId; }
	        set
	        {
	            if ((this._TimeZoneRegionId != value))
	            {
	                this.SendPropertyChanging();
	                this._TimeZoneRegionId = value;
	                this.SendPropertyChanged("TimeZoneRegionId");
	            }
	        }
	    }

	    [Column(Storage = "_LockCardFormat", DbType = "SmallInt NOT NULL")]
	    public short LockCardFormat
	    {
	        get { return this._LockCardFormat; }
	        set
	        {
	            if ((this._LockCardFormat != value))
	            {
	                this.SendPropertyChanging();
	                this._LockCardFormat = value;
	                this.SendPropertyChanged("LockCardFormat");
	            }
	        }
	    }

	    [Column(Storage = "_LockUpdateFrequency", DbType = "SmallInt NOT NULL")]
	    public short LockUpdateFrequency
	    {
	        get { return this._LockUpdateFrequency; }
	        set
	        {
	            if ((this._LockUpdateFrequency != value))
	            {
	                this.SendPropertyChanging();
	                this._LockUpdateFrequency = value;
	                this.SendPropertyChanged("LockUpdateFrequency");
	            }
	        }
	    }

	    [Column(Storage = "_UpdateFirmware", DbType = "Bit NOT NULL")]
	    public bool UpdateFirmware
	    {
	        get { return this._UpdateFirmware; }
	        set
	        {
	            if ((this._UpdateFirmware != value))
	            {
	                this.SendPropertyChanging();
	                this._UpdateFirmware = value;
	                this.SendPropertyChanged("UpdateFirmware");
	            }
	        }
	    }

	    [Column(Storage = "_HardwareName", DbType = "NVarChar(255)")]
	    public string HardwareName
	    {
	        get { return this._HardwareName; }
	        set
	        {
	            if ((this._HardwareName != value))
	            {
	                this.SendPropertyChanging();
	                this._HardwareName = value;
	                this.SendPropertyChanged("HardwareName");
	            }
	        }
	    }

	    [Column(Storage = "_EngageType", DbType = "SmallInt")]
	    public Nullable<short> EngageType
	    {
	        get { return this._EngageType; }
	        set
	        {
	            if ((this._EngageType != value))
	            {
	                this.SendPropertyChanging();
	                this._EngageType = value;
	                this.SendPropertyChanged("EngageType");
	            }
	        }
	    }

	    [Column(Storage = "_BlinkIntLed", DbType = "Bit NOT NULL")]
	    public bool BlinkIntLed
	    {
	        get { return this._BlinkIntLed; }
	        set
	        {
	            if ((this._BlinkIntLed != value))
	            {
	                this.SendPropertyChanging();
	                this._BlinkIntLed = value;
	                this.SendPropertyChanged("BlinkIntLed");
	            }
	        }
	    }

	    [Column(Storage = "_RapidBlink", DbType = "Bit NOT NULL")]
	    public bool RapidBlink
	    {
	        get { return this._RapidBlink; }
	        set
	        {
	            if ((this._RapidBlink != value))
	            {
	                this.SendPropertyChanging();
	                this._RapidBlink = value;
	                this.SendPropertyChanged("RapidBlink");
	            }
	        }
	    }

	    /// <summary>
	    /// Int column, so its range is wider than that of the short-based columns around it.
	    /// </summary>
	    [Column(Storage = "_EngageCommandSequence", DbType = "Int NOT NULL")]
	    public int EngageCommandSequence
	    {
	        get { return this._EngageCommandSequence; }
	        set
	        {
	            if ((this._EngageCommandSequence != value))
	            {
	                this.SendPropertyChanging();
	                this._EngageCommandSequence = value;
	                this.SendPropertyChanged("EngageCommandSequence");
	            }
	        }
	    }

	    /// <summary>
	    /// Nullable int column; null means the column is NULL, and the setter treats null over null
	    /// as no change.
	    /// </summary>
	    [Column(Storage = "_DoorId", DbType = "Int")]
	    public Nullable<int> DoorId
	    {
	        get { return this._DoorId; }
	        set
	        {
	            if ((this._DoorId != value))
	            {
	                this.SendPropertyChanging();
	                this._DoorId = value;
	                this.SendPropertyChanged("DoorId");
	            }
	        }
	    }

	    [Column(Storage = "_ReaderSensitivity", DbType = "Int NOT NULL")]
	    public int ReaderSensitivity
	    {
	        get { return this._ReaderSensitivity; }
	        set
	        {
	            if ((this._ReaderSensitivity != value))
	            {
	                this.SendPropertyChanging();
	                this._ReaderSensitivity = value;
	                this.SendPropertyChanged("ReaderSensitivity");
	            }
	        }
	    }

	    [Column(Storage = "_ExtFeatureType", DbType = "SmallInt NOT NULL")]
	    public short ExtFeatureType
	    {
	        get { return this._ExtFeatureType; }
	        set
	        {
	            if ((this._ExtFeatureType != value))
	            {
	                this.SendPropertyChanging();
	                this._ExtFeatureType = value;
	                this.SendPropertyChanged("ExtFeatureType");
	            }
	        }
	    }

	    [Column(Storage = "_OsdpLinked", DbType = "Bit NOT NULL")]
	    public bool OsdpLinked
	    {
	        get { return this._OsdpLinked; }
	        set
	        {
	            if ((this._OsdpLinked != value))
	            {
	                this.SendPropertyChanging();
	                this._OsdpLinked = value;
	                this.SendPropertyChanged("OsdpLinked");
	            }
	        }
	    }

	    /// <summary>
	    /// BigInt column mapped to long, the only 64-bit member of this entity.
	    /// </summary>
	    [Column(Storage = "_SuppressedAlerts", DbType = "BigInt NOT NULL")]
	    public long SuppressedAlerts
	    {
	        get { return this._SuppressedAlerts; }
	        set
	        {
	            if ((this._SuppressedAlerts != value))
	            {
	                this.SendPropertyChanging();
	                this._SuppressedAlerts = value;
	                this.SendPropertyChanged("SuppressedAlerts");
	            }
	        }
	    }

	    [Column(Storage = "_GenerateInvalidCardAudits", DbType = "Bit NOT NULL")]
	    public bool GenerateInvalidCardAudits
	    {
	        get { return this._GenerateInvalidCardAudits; }
	        set
	        {
	            if ((this._GenerateInvalidCardAudits != value))
	            {
	                this.SendPropertyChanging();
	                this._GenerateInvalidCardAudits = value;
	                this.SendPropertyChanged("GenerateInvalidCardAudits");
	            }
	        }
	    }

	    [Column(Storage = "_StrikeFollowerPulse", DbType = "SmallInt NOT NULL")]
	    public short StrikeFollowerPulse
	    {
	        get { return this._StrikeFollowerPulse; }
	        set
	        {
	            if ((this._StrikeFollowerPulse != value))
	            {
	                this.SendPropertyChanging();
	                this._StrikeFollowerPulse = value;
	                this.SendPropertyChanged("StrikeFollowerPulse");
	            }
	        }
	    }

	    [Column(Storage = "_StrikeFollowerDelay", DbType = "SmallInt NOT NULL")]
	    public short StrikeFollowerDelay
	    {
	        get { return this._StrikeFollowerDelay; }
	        set
	        {
	            if ((this._StrikeFollowerDelay != value))
	            {
	                this.SendPropertyChanging();
	                this._StrikeFollowerDelay = value;
	                this.SendPropertyChanged("StrikeFollowerDelay");
	            }
	        }
	    }

	    [Column(Storage = "_IsCheckInReader", DbType = "Bit NOT NULL")]
	    public bool IsCheckInReader
	    {
	        get { return this._IsCheckInReader; }
	        set
	        {
	            if ((this._IsCheckInReader != value))
	            {
	                this.SendPropertyChanging();
	                this._IsCheckInReader = value;
	                this.SendPropertyChanged("IsCheckInReader");
	            }
	        }
	    }

	    /// <summary>
	    /// Last mapped column; like the other Bit NOT NULL columns, it defaults to false on a new
	    /// instance.
	    /// </summary>
	    [Column(Storage = "_IsExemptFromCheckIn", DbType = "Bit NOT NULL")]
	    public bool IsExemptFromCheckIn
	    {
	        get { return this._IsExemptFromCheckIn; }
	        set
	        {
	            if ((this._IsExemptFromCheckIn != value))
	            {
	                this.SendPropertyChanging();
	                this._IsExemptFromCheckIn = value;
	                this.SendPropertyChanged("IsExemptFromCheckIn");
	            }
	        }
	    }

	    /// <summary>
	    /// A DataContext that tracks this entity subscribes to PropertyChanging so it can copy the
	    /// original values before the first edit.
	    /// </summary>
	    public event PropertyChangingEventHandler PropertyChanging;
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Passes the shared args instance for every property.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			// With no subscriber, such as an entity that was never attached to a context, nothing
			// is raised and the setter only stores the value.
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// Builds new args on each call, carrying the name that each setter passes as a string
		/// literal. A renamed property needs its literal updated too.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
