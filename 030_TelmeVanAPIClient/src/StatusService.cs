/*
 * Receives status messages pushed by the API service over a duplex WCF channel, turns them into
 * StatusBase objects, and raises StatusReceived only for points a caller has asked about. Each
 * Request...Status method first adds its node to a shared point filter and then forwards the
 * request to QueryService, so the status pushed back later passes that filter. Pushed messages
 * arrive through StatusCallback and go to Callback_StatusEvent. There they are split by message
 * type into status objects, and each object is checked against the filter under one lock before it
 * is raised. Subscribe needs HostAddress to be set first and builds the channel those callbacks
 * travel on; Unsubscribe and channel faults tear it down.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using TelmeVan.API.Objects;
using TelmeVan.APIClient.Status;
using TelmeVan.APIClient.StatusAPI;
using Node = TelmeVan.API.Objects.Node;

namespace TelmeVan.APIClient
{
    /// <summary>
    /// Event handler Status service. This event is thrown every time a message is received from the API Service
    /// </summary>
    /// <param name="statusEventArgs">Status event arguments</param>
    public delegate void StatusCallbackEventHandler(StatusClientEventArgs statusEventArgs);

    /// <summary>
    /// Provides status updates from the API Service
    /// </summary>
    public class StatusService : IApiService, ICallbackAPI
    {
        /// <summary>
        /// Guards only _pointFilter. The request methods, the callback path, StopStatusUpdate and
        /// ClearPointFilter can run on different threads, so every read and write of the filter
        /// takes this lock; the channel field is not covered by it.
        /// </summary>
        private object _lock = new object();

        /// <summary>
        /// Created lazily by Instance; the constructor is private, so Instance is the only way to
        /// obtain the service.
        /// </summary>
        static StatusService _instance;

        // The Object
        TelmeVan.APIClient.StatusAPI.StatusAPIClient _statusAPIClient;

        /// <summary>
        /// The point filter tells which points will be kept from each status result
        /// </summary>
        private Dictionary<short, List<short>> _pointFilter = new Dictionary<short, List<short>>();

        private StatusService()
        {
            // HostAddress starts null, which makes Subscribe throw until a caller sets it.
            this.HostAddress = null;
            // The callback object and its single StatusEvent hook are created once here and reused
            // by every later Subscribe, because each new channel wraps this same Callback.
            this.Callback = new StatusCallback();
            this.Callback.StatusEvent += new StatusEventHandler(Callback_StatusEvent);
        }

        /// <summary>
        /// Returns the singleton instance
        /// </summary>
        public static StatusService Instance
        {
            get
            {
                // Builds the service on first access and returns that same object on every later
                // access.
                if (_instance == null)
                {
                    _instance = new StatusService();
                }

                return _instance;
            }
        }

        /// <summary>
        /// Event thrown when a status call back is received
        /// </summary>
        public event StatusCallbackEventHandler StatusReceived;

        /// <summary>
        /// Clears the point filter n the event 
        /// </summary>
        public void ClearPointFilter()
        {
            lock (_lock)
            {
                // Once cleared, no status passes PassesFilterTest until a Request...Status call
                // adds its node again.
                _pointFilter.Clear();
            }
        }

        /// <summary>
        /// Stop the status update for a node, if there is nothing that 
        /// starts the update it will automatically stop by itself
        /// </summary>
        public void StopStatusUpdate(Node node)
        {
            lock (_lock)
            {
                // A node that was never added is ignored. Only the node id is removed; the
                // namespace key stays, possibly with an empty list, which PassesFilterTest treats
                // the same as a missing key.
                if (_pointFilter.ContainsKey(node.NamespaceId) && _pointFilter[node.NamespaceId].Contains(node.NodeId))
                {
                    _pointFilter[node.NamespaceId].Remove(node.NodeId);
                }
            }
        }

        /// <summary>
        /// Request control point status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the control point</param>
        /// <returns>control point status</returns>
        public bool RequestControlPointStatus(string authUserName, string password, Node node)
        {
            // The node goes into the filter before the query is sent, so a status pushed back
            // because of this request is not dropped by PassesFilterTest; every Request method
            // below follows the same order.
            UpdatePointFilter(node);
            // QueryService's result is returned unchanged, and the filter entry stays even if the
            // request returns false, until StopStatusUpdate or ClearPointFilter removes it.
            return QueryService.Instance.RequestControlPointStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request monitor point status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the monitor point</param>
        /// <returns>control point status</returns>
        public bool RequestMonitorPointStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestMonitorPointStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request IO Board status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">password</param>
        /// <param name="node">node of the IO Board</param>
        /// <returns>IO Board status</returns>
        public bool RequestIoBoardStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestIoBoardStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Controller status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the Controller</param>
        /// <returns>Controller status</returns>
        public bool RequestControllerStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestControllerStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Door status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the Door</param>
        /// <returns>Controller status</returns>
        public bool RequestDoorStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestDoorStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Elevator status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the Elevator</param>
        /// <returns>Controller status</returns>
        public bool RequestElevatorStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestElevatorStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Cabinet status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the Cabinet</param>
        /// <returns>Cabinet status</returns>
        public bool RequestCabinetStatus(string authUserName, string password, Node node)
        {
            // The cabinet node is added under its own namespace, but ProcessCabinetStatus reports
            // every cabinet under namespace 152, so the two must match for cabinet statuses to be
            // raised.
            UpdatePointFilter(node);
            return QueryService.Instance.RequestCabinetStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Indicator Icon status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">password</param>
        /// <param name="node">node of the Indicator Icon</param>
        /// <returns>Indicator Icon status</returns>
        public bool RequestIndicatorIconStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);

            IDictionary<short, string> IndicatorIconPointEnumerate = null;
            // Lists the icon's points as id-to-name pairs; the names are read below to find doors
            // that must also pass the filter.
            IndicatorIconPointEnumerate = QueryService.Instance.IndicatorIconPointEnumerate(authUserName, password, node.NodeId);

            foreach (KeyValuePair<short, string> keyvpair in IndicatorIconPointEnumerate)
            {
                // A name containing "Door" has the text from index 5 onward parsed as a node id
                // and added under namespace 70. For example, "Door 12" gives Substring(5) = "12"
                // and node id 12. A name shorter than five characters, or one with a non-numeric
                // remainder, makes Substring or Convert.ToInt16 throw, and then the status request
                // below is never sent.
                if (keyvpair.Value.Contains("Door"))
                {
                    UpdatePointFilterbyId(70, Convert.ToInt16(keyvpair.Value.Substring(5, keyvpair.Value.Length - 5)));
                }
            }

            return QueryService.Instance.RequestIndicatorIconStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Monitor Point Group status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the Monitor Point Group</param>
        /// <returns>Monitor Point Group status</returns>
        public bool RequestMonitorPointGroupStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestAlarmPointGroupStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Alarm Point Group status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the Alarm Point Group</param>
        /// <returns>Alarm Point Group status</returns>
        public bool RequestAlarmPointGroupStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestAlarmPointGroupStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Access Area status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the Access Area</param>
        /// <returns>Access Area status</returns>
        public bool RequestAccessAreaStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestAccessAreaStatus(authUserName, password, node);
        }

        /// <summary>
        /// Request Time Zone status
        /// </summary>
        /// <param name="authUserName">authentication username</param>
        /// <param name="password">passwordert</param>
        /// <param name="node">node of the time zone</param>
        /// <returns>time zone status</returns>
        public bool RequestTimeZoneStatus(string authUserName, string password, Node node)
        {
            UpdatePointFilter(node);
            return QueryService.Instance.RequestTimeZoneStatus(authUserName, password, node); ;
        }

        /// <summary>
        /// Process the event entries as Status objects
        /// </summary>
        /// <param name="statusEventArgs">the event arguments from the service</param>
        /// <returns>the list of status events</returns>
        private List<StatusBase> ProcessStatusEventArgsFromService(StatusEventArgs statusEventArgs)
        {
            // An empty list comes back for a message with no nodes or with an unhandled message
            // type, and Callback_StatusEvent then raises nothing.
            List<StatusBase> statusList = new List<StatusBase>();

            if (statusEventArgs.Node.Length > 0)
            {
                // Only the first pass matters: the trailing break leaves the loop, so the switch
                // runs once per message and the loop variable is never read.
                foreach (StatusAPI.Node node in statusEventArgs.Node)
                {
                    switch (statusEventArgs.MessageType)
                    {
                        case StatusMessageType.ControllerIdReport:
                            // The single-node handlers return null for a message carrying more
                            // than one node, so such a message adds nothing.
                            StatusBase controllerIdReportStatus = ProcessControllerIdReportStatus(statusEventArgs);
                            if (controllerIdReportStatus != null)
                            {
                                statusList.Add(controllerIdReportStatus);
                            }
                            break;

                        case StatusMessageType.ControllerPortDriver:
                            StatusBase controllerPortDriverStatus = ProcessControllerPortDriverStatus(statusEventArgs);
                            if (controllerPortDriverStatus != null)
                            {
                                statusList.Add(controllerPortDriverStatus);
                            }
                            break;

                        case StatusMessageType.ControllerTransaction:
                            StatusBase controllerTransStatus = ProcessControllerTransactionStatus(statusEventArgs);
                            if (controllerTransStatus != null)
                            {
                                statusList.Add(controllerTransStatus);
                            }
                            break;

                        case StatusMessageType.IoBoard:
                            StatusBase ioBoardStatus = ProcessIoBoardStatus(statusEventArgs);
                            if (ioBoardStatus != null)
                            {
                                statusList.Add(ioBoardStatus);
                            }
                            break;

                        case StatusMessageType.ControlPoint:
                            // Control point results replace the list rather than being appended;
                            // because the switch runs only once, the list is still empty at this
                            // point.
                            statusList = ProcessControlPointStatus(statusEventArgs);
                            break;

                        case StatusMessageType.MonitorPoint:
                            // Parent namespaces 153 to 161 are the ones ProcessCabinetStatus maps
                            // to cabinet sensors. A message can match both tests. Then the cabinet
                            // statuses are added first, and the monitor point pass still turns
                            // every node, including the cabinet sensors, into MonitorPointStatus
                            // entries.
                            if (statusEventArgs.Node.Any(n => n.ParentNamespaceId >= 153 &&
                                n.ParentNamespaceId <= 161))
                            {
                                List<StatusBase> cabinetStatusList = ProcessCabinetStatus(statusEventArgs);
                                if (cabinetStatusList != null && cabinetStatusList.Count > 0)
                                {
                                    statusList.AddRange(cabinetStatusList);
                                }
                            }
                            if (statusEventArgs.Node.Any(n => !(n.ParentNamespaceId >= 153 &&
                                n.ParentNamespaceId <= 161)))
                            {
                                List<StatusBase> monitorPointStatusList = ProcessMonitorPointStatus(statusEventArgs);
                                if (monitorPointStatusList != null && monitorPointStatusList.Count > 0)
                                {
                                    statusList.AddRange(monitorPointStatusList);
                                }
                            }
                            break;

                        case StatusMessageType.MonitorPointGroup:
                            StatusBase mpgStatus = ProcessMonitorPointGroupStatus(statusEventArgs);
                            if (mpgStatus != null)
                            {
                                statusList.Add(mpgStatus);
                            }
                            break;

                        case StatusMessageType.Door:
                            StatusBase doorStatus = ProcessDoorStatus(statusEventArgs);
                            if (doorStatus != null)
                            {
                                statusList.Add(doorStatus);
                            }
                            break;

                        case StatusMessageType.Elevator:
                            StatusBase elevatorStatus = ProcessElevatorStatus(statusEventArgs);
                            if (elevatorStatus != null)
                            {
                                statusList.Add(elevatorStatus);
                            }
                            break;

                        case StatusMessageType.AccessArea:
                            StatusBase accessAreaStatus = ProcessAccessAreaStatus(statusEventArgs);
                            if (accessAreaStatus != null)
                            {
                                statusList.Add(accessAreaStatus);
                            }
                            break;

                        case StatusMessageType.TimeZone:
                            // ProcessTimeZoneStatus never returns null, so AddRange needs no check
                            // here.
                            statusList.AddRange(ProcessTimeZoneStatus(statusEventArgs));
                            break;
                    }

                    // each handler above processes every node of the message
                    break;
                }
            }

            return statusList;
        }


        /// <summary>
        /// Process controller status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the controller status</returns>
        private StatusBase ProcessControllerIdReportStatus(StatusEventArgs statusEventArgs)
        {
            StatusBase controllerIdReportStatus = null;

            // Only a single-node message is converted, since the attribute arrays then describe
            // that one node. BooleanStatusAttribs must hold at least one value or the indexing
            // below throws.
            if (statusEventArgs.Node.Length == 1)
            {
                controllerIdReportStatus =
                    new ControllerIdReportStatus(
                        statusEventArgs.Node[0].NodeId,
                        statusEventArgs.Node[0].NamespaceId,
                        statusEventArgs.ShortStatusAttribs.ToList(),
                        statusEventArgs.IntStatusAttribs.ToList(),
                        statusEventArgs.BooleanStatusAttribs[0],
                        statusEventArgs.StringStatusAttribs.ToList());
            }

            return controllerIdReportStatus;
        }


        /// <summary>
        /// Process controller status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the controller status</returns>
        private StatusBase ProcessControllerPortDriverStatus(StatusEventArgs statusEventArgs)
        {
            StatusBase controllerPortDriverStatus = null;

            if (statusEventArgs.Node.Length == 1)
            {
                // The first int attribute becomes the port driver value, while the short
                // attributes are passed whole.
                controllerPortDriverStatus =
                    new ControllerPortDriverStatus(
                        statusEventArgs.Node[0].NodeId,
                        statusEventArgs.Node[0].NamespaceId,
                        statusEventArgs.ShortStatusAttribs.ToList(),
                        statusEventArgs.IntStatusAttribs[0]);
            }

            return controllerPortDriverStatus;
        }

        /// <summary>
        /// Process controller Transaction status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the controller status</returns>
        private StatusBase ProcessControllerTransactionStatus(StatusEventArgs statusEventArgs)
        {
            StatusBase controllerTransStatus = null;

            if (statusEventArgs.Node.Length == 1)
            {
                // Here the roles are swapped: the int attributes go as a list and only the first
                // short attribute is used.
                controllerTransStatus =
                    new ControllerTransactionStatus(
                        statusEventArgs.Node[0].NodeId,
                        statusEventArgs.Node[0].NamespaceId,
                        statusEventArgs.IntStatusAttribs.ToList(),
                        statusEventArgs.ShortStatusAttribs[0]);
            }

            return controllerTransStatus;
        }

        /// <summary>
        /// Process IO board status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the IO board status</returns>
        private StatusBase ProcessIoBoardStatus(StatusEventArgs statusEventArgs)
        {
            StatusBase ioBoardStatus = null;

            if (statusEventArgs.Node.Length == 1)
            {
                ioBoardStatus =
                    new IoBoardStatus(
                        statusEventArgs.Node[0].NodeId,
                        statusEventArgs.Node[0].NamespaceId,
                        statusEventArgs.ShortStatusAttribs.ToList(),
                        statusEventArgs.IntStatusAttribs.ToList());
            }

            return ioBoardStatus;
        }

        /// <summary>
        /// Process control point status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the control point status</returns>
        private List<StatusBase> ProcessControlPointStatus(StatusEventArgs statusEventArgs)
        {
            List<StatusBase> produceControlPointStatus = new List<StatusBase>();

            if (statusEventArgs.Node.Length > 0)
            {
                for (int i = 0; i < statusEventArgs.Node.Length; ++i)
                {
                    StatusAPI.Node n = statusEventArgs.Node[i];
                    // Node i is paired with ShortStatusAttribs[i] by position, so the short array
                    // needs at least one value per node; any extra trailing values are ignored.
                    short val = statusEventArgs.ShortStatusAttribs[i];

                    produceControlPointStatus.Add(new ControlPointStatus(n.NodeId, n.NamespaceId, val));
                }
            }

            return produceControlPointStatus;
        }

        /// <summary>
        /// Process cabinet status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the Monitor point status</returns>
        private List<StatusBase> ProcessCabinetStatus(StatusEventArgs statusEventArgs)
        {
            List<StatusBase> produceCabinetStatus = new List<StatusBase>();

            // Cabinet sensors are the nodes whose parent namespace lies between 153 and 161 and
            // that name a parent node; a sensor with no ParentNodeId is dropped.
            List<StatusAPI.Node> rackPointList = statusEventArgs.Node.Where(s =>
                s.ParentNamespaceId >= 153 &&
                s.ParentNamespaceId <= 161 &&
                s.ParentNodeId != null).ToList();

            if (!rackPointList.Any())
            {
                // Null, not an empty list, signals that no cabinet points were found, and the
                // caller checks for both.
                return null;
            }

            // One CabinetStatus is built per distinct parent node, which merges sensors of the
            // same rack. For example, sensors with parents 5, 5 and 9 yield two statuses, one for
            // rack 5 and one for rack 9.
            foreach (var rackNodeId in rackPointList.Select(s => s.ParentNodeId).Distinct())
            {
                List<StatusAPI.Node> pointList = rackPointList.Where(s => s.ParentNodeId == rackNodeId).ToList();

                List<KeyValuePair<string, string>> produceSensorStatus = new List<KeyValuePair<string, string>>();

                foreach (StatusAPI.Node n in pointList)
                {
                    // The value is looked up by the node's position in the full node array,
                    // because rackPointList is filtered and its indexes no longer line up with
                    // ShortStatusAttribs.
                    short val = statusEventArgs.ShortStatusAttribs[Array.IndexOf(statusEventArgs.Node, n)];

                    // The parent namespace picks the sensor label and the value picks its state.
                    // For every sensor, 0 and 16 mean Secure. The doors and the mechanical locks
                    // tell 1 apart from 17, while the panels and the electronic locks treat them
                    // alike. Any other value adds no entry for that sensor.
                    switch (n.ParentNamespaceId)
                    {
                        case 153:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Front Door", "Secure"));
                                    break;
                                case 1:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Front Door", "Forced"));
                                    break;
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Front Door", "Open"));
                                    break;
                                default:
                                    break;
                            }
                            break;
                        case 154:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Back Door", "Secure"));
                                    break;
                                case 1:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Back Door", "Forced"));
                                    break;
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Back Door", "Open"));
                                    break;
                                default:
                                    break;
                            }
                            break;
                        case 155:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Left Panel", "Secure"));
                                    break;
                                case 1:
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Left Panel", "Open"));
                                    break;
                                default:
                                    break;
                            }
                            break;
                        case 156:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Right Panel", "Secure"));
                                    break;
                                case 1:
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Right Panel", "Open"));
                                    break;
                                default:
                                    break;
                            }
                            break;
                        case 157:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Top Panel", "Secure"));
                                    break;
                                case 1:
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Top Panel", "Open"));
                                    break;
                                default:
                                    break;
                            }
                            break;
                        case 158:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Front Electronic", "Secure"));
                                    break;
                                case 1:
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Front Electronic", "Unlocked"));
                                    break;
                                default:
                                    break;
                            }
                            break;
                        case 159:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Front Mechanical", "Secure"));
                                    break;
                                case 1:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Front Mechanical", "Key Used"));
                                    break;
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Front Mechanical", "Unlocked"));
                                    break;
                                default:
                                    break;
                            }
                            break;
                        case 160:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Back Electronic", "Secure"));
                                    break;
                                case 1:
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Back Electronic", "Unlocked"));
                                    break;
                                default:
                                    break;
                            }
                            break;
                        case 161:
                            switch (val)
                            {
                                case 0:
                                case 16:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Back Mechanical", "Secure"));
                                    break;
                                case 1:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Back Mechanical", "Key Used"));
                                    break;
                                case 17:
                                    produceSensorStatus.Add(new KeyValuePair<string, string>("Back Mechanical", "Unlocked"));
                                    break;
                                default:
                                    break;
                            }
                            break;

                        default:
                            break;
                    }
                }

                // The rack id cannot be null here because null parents were filtered out. A rack
                // whose sensors all had unmapped values still yields a status, with an empty
                // sensor list. It is reported under namespace 152, so it passes the filter only if
                // that rack id was registered under 152.
                produceCabinetStatus.Add(new CabinetStatus(rackNodeId.Value, 152, produceSensorStatus));
            }

            return produceCabinetStatus;
        }

        /// <summary>
        /// Process monitor point status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the Monitor point status</returns>
        private List<StatusBase> ProcessMonitorPointStatus(StatusEventArgs statusEventArgs)
        {
            List<StatusBase> produceMonitorPointStatus = new List<StatusBase>();

            if (statusEventArgs.Node.Length > 0)
            {
                for (int i = 0; i < statusEventArgs.Node.Length; ++i)
                {
                    StatusAPI.Node n = statusEventArgs.Node[i];
                    // Same positional pairing as for control points: one status per node, each
                    // with its own short value.
                    short val = statusEventArgs.ShortStatusAttribs[i];

                    produceMonitorPointStatus.Add(new MonitorPointStatus(n.NodeId, n.NamespaceId, val));
                }
            }

            return produceMonitorPointStatus;
        }

        /// <summary>
        /// Process monitor point group status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the Monitor Point Group status</returns>
        private StatusBase ProcessMonitorPointGroupStatus(StatusEventArgs statusEventArgs)
        {
            StatusBase mpgStatus = null;

            if (statusEventArgs.Node.Length == 1)
            {
                // A group status keeps all short attributes as one list for its single node.
                mpgStatus =
                    new MonitorPointGroupStatus(
                        statusEventArgs.Node[0].NodeId,
                        statusEventArgs.Node[0].NamespaceId,
                        statusEventArgs.ShortStatusAttribs.ToList());
            }

            return mpgStatus;
        }

        /// <summary>
        /// Process door status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the door status</returns>
        private StatusBase ProcessDoorStatus(StatusEventArgs statusEventArgs)
        {
            StatusBase doorStatus = null;

            if (statusEventArgs.Node.Length == 1)
            {
                // Door statuses, like elevator statuses below, take both the short and the string
                // attributes whole.
                doorStatus =
                    new DoorStatus(
                        statusEventArgs.Node[0].NodeId,
                        statusEventArgs.Node[0].NamespaceId,
                        statusEventArgs.ShortStatusAttribs.ToList(),
                        statusEventArgs.StringStatusAttribs.ToList());
            }

            return doorStatus;
        }

        /// <summary>
        /// Process elevator status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the elevator status</returns>
        private StatusBase ProcessElevatorStatus(StatusEventArgs statusEventArgs)
        {
            StatusBase elevatorStatus = null;

            if (statusEventArgs.Node.Length == 1)
            {
                elevatorStatus =
                    new ElevatorStatus(
                        statusEventArgs.Node[0].NodeId,
                        statusEventArgs.Node[0].NamespaceId,
                        statusEventArgs.ShortStatusAttribs.ToList(),
                        statusEventArgs.StringStatusAttribs.ToList());
            }

            return elevatorStatus;
        }

        /// <summary>
        /// Process access area status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the access area status</returns>
        private StatusBase ProcessAccessAreaStatus(StatusEventArgs statusEventArgs)
        {
            StatusBase accessAreaStatus = null;

            if (statusEventArgs.Node.Length == 1)
            {
                // As with the transaction status, the int attributes go whole and only the first
                // short attribute is used.
                accessAreaStatus =
                    new AccessAreaStatus(
                        statusEventArgs.Node[0].NodeId,
                        statusEventArgs.Node[0].NamespaceId,
                        statusEventArgs.IntStatusAttribs.ToList(),
                        statusEventArgs.ShortStatusAttribs[0]);
            }

            return accessAreaStatus;
        }


        /// <summary>
        /// Process time zone status
        /// </summary>
        /// <param name="statusEventArgs">the status event arguments</param>
        /// <returns>the time zone status</returns>
        private List<StatusBase> ProcessTimeZoneStatus(StatusEventArgs statusEventArgs)
        {
            List<StatusBase> list = new List<StatusBase>();

            if (statusEventArgs.Node.Length != 0)
            {
                // The day time zone value sits after the per-node values. With three nodes,
                // indexes 0 to 2 hold each zone's value and index 3 holds the shared one, so the
                // array needs Node.Length + 1 entries or this read throws.
                short daytz = statusEventArgs.ShortStatusAttribs[statusEventArgs.Node.Length];
                // time zone active state
                for (int i = 0; i < statusEventArgs.Node.Length; ++i)
                {
                    StatusAPI.Node node = statusEventArgs.Node[i];
                    short val = statusEventArgs.ShortStatusAttribs[i];// for time zone (frequency of execution)

                    // the shortStatusAttribs[0] represents the time zone active value
                    // the shortStatusAttribs[1] represents the day time zone number
                    List<short> attribs = new List<short>();
                    attribs.Add(val);
                    attribs.Add(daytz);

                    // Every zone in the message gets the same day time zone value as its second
                    // attribute.
                    list.Add(new TimeZoneStatus(node.NodeId, node.NamespaceId, attribs));
                }

            }

            return list;
        }

        /// <summary>
        /// Update the point filter with the new node
        /// </summary>
        /// <param name="node">the note to be used in the point filter</param>
        private void UpdatePointFilter(Node node)
        {
            lock (_lock)
            {
                // The namespace list is created on first use, and node ids are kept unique, so
                // repeated requests for the same node leave a single entry.
                if (!_pointFilter.ContainsKey(node.NamespaceId))
                {
                    _pointFilter.Add(node.NamespaceId, new List<short>());
                }

                if (!_pointFilter[node.NamespaceId].Contains(node.NodeId))
                {
                    _pointFilter[node.NamespaceId].Add(node.NodeId);
                }
            }
        }

        /// <summary>
        /// Updates the point filter by Id
        /// </summary>
        /// <param name="namespaceId"></param>
        /// <param name="nodeId"></param>
        private void UpdatePointFilterbyId(short namespaceId, short nodeId)
        {
            lock (_lock)
            {
                // Works like UpdatePointFilter but takes the ids directly, for points that have no
                // Node object at hand, such as the doors found for an indicator icon.
                if (!_pointFilter.ContainsKey(namespaceId))
                {
                    _pointFilter.Add(namespaceId, new List<short>());
                }

                if (!_pointFilter[namespaceId].Contains(nodeId))
                {
                    _pointFilter[namespaceId].Add(nodeId);
                }
            }
        }
        /// <summary>
        /// Determine if the status message passes the filter test
        /// </summary>
        /// <param name="message">the message to be tested</param>
        /// <returns>true if the message passes the test</returns>
        private bool PassesFilterTest(StatusBase message)
        {
            bool passesFilter = false;

            lock (_lock)
            {
                // A status passes only when both its namespace and its id were registered; a
                // namespace whose list has been emptied by StopStatusUpdate lets nothing through.
                if (_pointFilter.ContainsKey(message.NamespaceId) &&
                    _pointFilter[message.NamespaceId] != null &&
                    _pointFilter[message.NamespaceId].Contains(message.Id))
                {
                    passesFilter = true;
                }
            }

            return passesFilter;
        }

        /// <summary>
        /// Abort connection
        /// </summary>
        public void Abort()
        {
            // Leaves the field set, so State then reports the aborted client's own state, and a
            // later Unsubscribe only drops the reference.
            if (_statusAPIClient != null)
            {
                _statusAPIClient.Abort();
            }
        }

        /// <summary>
        /// Open connection
        /// </summary>
        public void Open()
        {
            // Only a client in the Closed state is reopened. After Unsubscribe the field is null
            // and nothing happens, so Subscribe is needed to get a new channel.
            if (_statusAPIClient != null &&
                _statusAPIClient.State == System.ServiceModel.CommunicationState.Closed)
            {
                _statusAPIClient.Open();
            }
        }

        /// <summary>
        /// Subscribe to the status events from the API
        /// </summary>
        /// <param name="authUserName">authentication user name</param>
        /// <param name="password">password</param>
        [System.ComponentModel.Localizable(false)]
        public void Subscribe(string authUserName, string password)
        {
            // The endpoint URI below is built from HostAddress, so subscribing is refused before
            // it is set.
            if (this.HostAddress == null)
            {
                throw new System.InvalidOperationException("Cannot subscribe until HostAddress is set");
            }

            // In case we are not properly unsubscribed
            this.Unsubscribe();

            // The InstanceContext routes the service's duplex callbacks to the shared Callback,
            // whose StatusEvent leads to Callback_StatusEvent.
            System.ServiceModel.InstanceContext instanceContext = new System.ServiceModel.InstanceContext(this.Callback);
            // Endpoint settings come from the configuration entry named StatusAPIEndpoint, and the
            // server's certificate must carry the DNS identity given here.
            _statusAPIClient = new TelmeVan.APIClient.StatusAPI.StatusAPIClient(
                instanceContext,
                "StatusAPIEndpoint",
                new System.ServiceModel.EndpointAddress(new Uri(this.HostAddress), System.ServiceModel.EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT")));
            // PeerOrChainTrust accepts the server certificate if it is in the trusted people store
            // or chains to a trusted root.
            _statusAPIClient.ClientCredentials.ServiceCertificate.Authentication.CertificateValidationMode = System.ServiceModel.Security.X509CertificateValidationMode.PeerOrChainTrust;
            // The lambda captures the credentials of this subscription and hands them to the fault
            // handler.
            _statusAPIClient.InnerChannel.Faulted += (s, e) => { InnerChannel_Faulted(authUserName, password); };
            // A false reply aborts the channel, clears the field through Unsubscribe and throws,
            // so after a refusal the service is left with no client.
            if (!_statusAPIClient.Subscribe(authUserName, password))
            {
                _statusAPIClient.Abort();
                this.Unsubscribe();
                throw new System.InvalidOperationException("The server refused the subscription");
            }
        }

        /// <summary>
        /// If the connection is faulted
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private void InnerChannel_Faulted(string authUserName, string password)
        {
            System.Diagnostics.Trace.WriteLine("API ERROR - API Client Status Service Faulted, Recreating");

            // After Abort the client is Closed, so the Unsubscribe call below skips the server
            // request and just clears the field. The captured credentials are not used, and
            // nothing here subscribes again.
            if (_statusAPIClient != null)
            {
                _statusAPIClient.Abort();
            }

            this.Unsubscribe();
        }

        /// <summary>
        /// Returns the state of the connection
        /// </summary>
        public System.ServiceModel.CommunicationState State
        {
            get
            {
                // A service that was never subscribed, or has been unsubscribed, reports Closed.
                if (_statusAPIClient == null)
                {
                    return System.ServiceModel.CommunicationState.Closed;
                }
                else
                {
                    return _statusAPIClient.State;
                }
            }
        }

        /// <summary>
        /// Returns the status of the connection
        /// </summary>
        public bool IsConneted()
        {
            // Any state other than Closed counts as connected, so Opening and Faulted also return
            // true.
            if (_statusAPIClient != null &&
                _statusAPIClient.State != System.ServiceModel.CommunicationState.Closed)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Unsubscribe to the status events from the API
        /// </summary>
        public void Unsubscribe()
        {
            if (_statusAPIClient != null)
            {
                // The server-side unsubscribe and Close run only on a channel that is not yet
                // closed. The field is cleared either way, so later calls see no client.
                if (_statusAPIClient.State != System.ServiceModel.CommunicationState.Closed)
                {
                    _statusAPIClient.Unsubscribe();
                    _statusAPIClient.Close();
                }

                _statusAPIClient = null;
            }
        }

        /// <summary>
        /// Set the host address of the connection
        /// </summary>
        public string HostAddress { get; set; }

        /// <summary>
        /// Parse the call back event
        /// </summary>
        private void Callback_StatusEvent(StatusEventArgs statusEventArgs)
        {
            // With no StatusReceived handlers attached, the message is not even parsed.
            if (this.StatusReceived != null)
            {
                List<StatusBase> statusList = ProcessStatusEventArgsFromService(statusEventArgs);

                if (statusList.Count > 0)
                {
                    foreach (StatusBase status in statusList)
                    {
                        // Each status is checked on its own, so one message can raise the event
                        // for some of its nodes and not others. Handlers run synchronously on the
                        // thread that delivered the callback, outside the filter lock.
                        if (PassesFilterTest(status))
                        {
                            this.StatusReceived(new StatusClientEventArgs(status));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The callback 
        /// </summary>
        StatusCallback Callback { get; set; }
    }

    /// <summary>
    /// Event handler arguments
    /// </summary>
    public class StatusClientEventArgs : EventArgs
    {
        /// <summary>
        /// Status message
        /// </summary>
        public StatusBase Status { get; private set; }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="statusMessage">status message</param>
        public StatusClientEventArgs(StatusBase statusMessage)
            : base()
        {
            this.Status = statusMessage;
        }
    }
}
