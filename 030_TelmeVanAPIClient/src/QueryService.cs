/*
 * Wraps one WCF proxy, QueryAPIClient, in a lazily created shared instance, so the rest of the
 * client reads access-control configuration, point status and alarm data through a single object.
 * InitQueryAPIClient must run first. It builds the proxy with a fixed DNS endpoint identity and
 * certificate validation mode, and hooks the channel's Faulted event. Most members pass the
 * caller's credentials straight to one service operation and let any exception propagate.
 * ReadObject and EnumerateTypeObjects choose the operation from an AccessObjectType, and
 * ValidateUser fetches a salt and may hash the password before the check. OpenClient, CloseClient,
 * Abort and State let callers manage the channel lifecycle.
 */
using TelmeVan.API.Enums;
using TelmeVan.API.Objects;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Security.Cryptography;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using TelmeVan.APIClient.QueryAPI;
using Node = TelmeVan.API.Objects.Node;
using TimeZone = TelmeVan.API.Objects.TimeZone;

namespace TelmeVan.APIClient
{
    /// <summary>
    /// The constructor is private, so Instance is the only way in. All mutable state is the one
    /// proxy field, which means every caller in the process shares the same channel, endpoint
    /// settings and fault handling.
    /// </summary>
    public class QueryService
    {
        /// <summary>
        /// Set on the first read of Instance and never cleared or replaced afterwards.
        /// </summary>
        private static QueryService _instance;

        /// <summary>
        /// The proxy behind every operation; null until InitQueryAPIClient runs. Abort, State,
        /// OpenClient and CloseClient check for null. ValidateUser catches the resulting exception.
        /// Every other method dereferences it directly and throws NullReferenceException if it is
        /// still unset.
        /// </summary>
        private QueryAPIClient _queryAPIClient;

        /// <summary>
        /// Leaves the proxy unset, so a new instance is unusable for queries until
        /// InitQueryAPIClient has been called on it.
        /// </summary>
        private QueryService()
        {
        }

        public static QueryService Instance
        {
            get
            {
                // The first get finds the field null and creates the object; every later get
                // returns that same reference, so state set through one caller is seen by all.
                if (QueryService._instance == null)
                    QueryService._instance = new QueryService();
                return QueryService._instance;
            }
        }

        /// <summary>
        /// Must be called before any query method. endpointConfigurationName selects a client
        /// endpoint section from the application configuration for binding settings. remoteAddress
        /// overrides the address and must be an absolute URI string, because new Uri throws
        /// UriFormatException on a relative or malformed value before any proxy is built.
        /// </summary>
        public void InitQueryAPIClient([Localizable(false)] string endpointConfigurationName, string remoteAddress)
        {
            // The explicit DNS identity sets the name the service certificate is checked against,
            // separately from the host in remoteAddress. The address can therefore use an IP or
            // another host name while the identity check still looks for the fixed name. No extra
            // address headers are attached.
            this._queryAPIClient = new QueryAPIClient(endpointConfigurationName, new EndpointAddress(new Uri(remoteAddress), EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT"), Array.Empty<AddressHeader>()));
            // PeerOrChainTrust accepts a service certificate that is in the Trusted People store
            // or that chains to a trusted root. A certificate issued outside a public chain
            // therefore works once it is placed in Trusted People.
            this._queryAPIClient.ClientCredentials.ServiceCertificate.Authentication.CertificateValidationMode = System.ServiceModel.Security.X509CertificateValidationMode.PeerOrChainTrust;
            // Subscribing immediately after construction means a fault at any later point,
            // including during the first call, reaches InnerChannel_Faulted. Both CloseClient and
            // the handler itself remove this subscription again.
            this._queryAPIClient.InnerChannel.Faulted += new EventHandler(this.InnerChannel_Faulted);
        }

        [Localizable(false)]
        private void InnerChannel_Faulted(object sender, EventArgs e)
        {
            Trace.WriteLine("API ERROR - API Client Query Service Faulted, Recreating");

            // Removing a newly constructed delegate still detaches the original, because delegate
            // equality compares the target object and the method. Detaching before Abort leaves no
            // handler attached to the dead channel.
            this._queryAPIClient.InnerChannel.Faulted -= new EventHandler(this.InnerChannel_Faulted);
            // Abort rather than Close, because Close on a faulted channel throws. Abort tears the
            // channel down at once without the graceful closing exchange.
            this._queryAPIClient.Abort();
        }

        /// <summary>
        /// Immediate teardown that skips the graceful close; a no-op when no proxy exists. Unlike
        /// CloseClient, it leaves the Faulted subscription attached.
        /// </summary>
        public void Abort()
        {
            if (this._queryAPIClient == null)
                return;
            this._queryAPIClient.Abort();
        }

        /// <summary>
        /// Reports the proxy's own communication state, or Closed when no proxy has been created.
        /// Callers therefore cannot tell an uninitialised service from a closed one by this value
        /// alone.
        /// </summary>
        public CommunicationState State
        {
            get
            {
                if (this._queryAPIClient != null)
                    return this._queryAPIClient.State;
                return CommunicationState.Closed;
            }
        }

        public void OpenClient()
        {
            // Open is called only when the proxy reports Closed. With no proxy, or in any other
            // state such as Opened or Faulted, the method returns without doing anything.
            if (this._queryAPIClient == null || this._queryAPIClient.State != CommunicationState.Closed)
                return;
            this._queryAPIClient.Open();
        }

        /// <summary>
        /// Graceful shutdown, and a no-op before InitQueryAPIClient.
        /// </summary>
        public void CloseClient()
        {
            if (this._queryAPIClient == null)
                return;
            // The handler is detached before Close, so a fault raised while closing does not log
            // and abort through InnerChannel_Faulted.
            this._queryAPIClient.InnerChannel.Faulted -= new EventHandler(this.InnerChannel_Faulted);
            this._queryAPIClient.Close();
        }

        /// <summary>
        /// Looks a node up by its namespace id and node id. The returned Node carries the
        /// ObjectType, NamespaceId and NodeId that ReadObject, GetCachedPointStatus and the
        /// Request...Status methods read from it.
        /// </summary>
        public Node NodeRead(string authUserName, string password, short namespaceId, short nodeId)
        {
            return this._queryAPIClient.NodeRead(authUserName, password, namespaceId, nodeId);
        }

        public Dictionary<short, string> NamespaceEnumerate(
          string authUserName,
          string password)
        {
            // Credentials are forwarded unchanged. As in the other forwarding methods, nothing is
            // caught, so a service fault or communication exception reaches the caller as thrown.
            return this._queryAPIClient.NamespaceEnumerate(authUserName, password);
        }

        /// <summary>
        /// Reads the full object behind a node by mapping node.ObjectType to its type-specific read
        /// operation. Only node.NodeId is sent; NamespaceId is ignored here. The result comes back
        /// typed as the base ApiBaseObject, so callers cast to the concrete type they expect.
        /// </summary>
        public ApiBaseObject ReadObject(string authUserName, string password, Node node)
        {
            // Stays null when no case matches, for example a Building node. That type then gets
            // null back without any service call.
            ApiBaseObject apiBaseObject = null;
            switch (node.ObjectType)
            {
                case AccessObjectType.AccessArea:
                    apiBaseObject = this._queryAPIClient.AccessAreaRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Site:
                    apiBaseObject = this._queryAPIClient.SiteRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Channel:
                    apiBaseObject = this._queryAPIClient.ChannelRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Controller:
                    apiBaseObject = this._queryAPIClient.ControllerRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.IoBoard:
                    apiBaseObject = this._queryAPIClient.IoBoardRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Input:
                    apiBaseObject = this._queryAPIClient.InputRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Output:
                    apiBaseObject = this._queryAPIClient.OutputRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Reader:
                    apiBaseObject = this._queryAPIClient.ReaderRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.MonitorPoint:
                    apiBaseObject = this._queryAPIClient.MonitorPointRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.MonitorPointGroup:
                    apiBaseObject = this._queryAPIClient.MonitorPointGroupRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.ControlPoint:
                    apiBaseObject = this._queryAPIClient.ControlPointRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Door:
                    apiBaseObject = this._queryAPIClient.DoorRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Elevator:
                    apiBaseObject = this._queryAPIClient.ElevatorRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Cabinet:
                    apiBaseObject = this._queryAPIClient.CabinetRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.Holiday:
                    apiBaseObject = this._queryAPIClient.HolidayRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.TimeZone:
                    apiBaseObject = this._queryAPIClient.TimeZoneRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.GlobalDoorGroup:
                    apiBaseObject = this._queryAPIClient.GlobalDoorGroupRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.GlobalElevatorGroup:
                    apiBaseObject = this._queryAPIClient.GlobalElevatorGroupRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.GlobalControlPoint:
                    apiBaseObject = this._queryAPIClient.GlobalControlPointRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.GlobalMonitorPoint:
                    apiBaseObject = this._queryAPIClient.GlobalMonitorPointRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.GlobalAlarmPoint:
                    apiBaseObject = this._queryAPIClient.GlobalAlarmPointRead(authUserName, password, node.NodeId);
                    break;
                case AccessObjectType.IndicatorIcon:
                    apiBaseObject = this._queryAPIClient.IndicatorIconRead(authUserName, password, node.NodeId);
                    break;
                // All three linked lock types share one read operation. A node of type
                // LinkedEngageLe with NodeId 5 is read as LinkedEngageRead(user, password, 5) and
                // yields a LinkedEngage. EnumerateTypeObjects, by contrast, lists each of these
                // types with its own operation.
                case AccessObjectType.LinkedEngageNde:
                case AccessObjectType.LinkedEngageLe:
                case AccessObjectType.LinkedSchlageControl:
                    apiBaseObject = this._queryAPIClient.LinkedEngageRead(authUserName, password, node.NodeId);
                    break;
            }
            // Either the service's result for the chosen case or the initial null; a null can also
            // come from the service itself, so callers should check for it either way.
            return apiBaseObject;
        }

        /// <summary>
        /// Lists every object of one type by mapping objectType to that type's enumerate operation,
        /// each producing a dictionary keyed by short. A value with no case leaves the result null,
        /// so callers must handle null as well as an empty dictionary.
        /// </summary>
        public Dictionary<short, string> EnumerateTypeObjects(string authUserName, string password, AccessObjectType objectType)
        {
            Dictionary<short, string> stringDictionary = null;
            switch (objectType)
            {
                case AccessObjectType.AccessArea:
                    stringDictionary = this._queryAPIClient.AccessAreaEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Site:
                    stringDictionary = this._queryAPIClient.SiteEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Channel:
                    stringDictionary = this._queryAPIClient.ChannelEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Controller:
                    stringDictionary = this._queryAPIClient.ControllerEnumerate(authUserName, password);
                    break;
                case AccessObjectType.IoBoard:
                    stringDictionary = this._queryAPIClient.IoBoardEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Input:
                    stringDictionary = this._queryAPIClient.InputEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Output:
                    stringDictionary = this._queryAPIClient.OutputEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Reader:
                    stringDictionary = this._queryAPIClient.ReaderEnumerate(authUserName, password);
                    break;
                case AccessObjectType.MonitorPoint:
                    stringDictionary = this._queryAPIClient.MonitorPointEnumerate(authUserName, password);
                    break;
                case AccessObjectType.MonitorPointGroup:
                    stringDictionary = this._queryAPIClient.MonitorPointGroupEnumerate(authUserName, password);
                    break;
                case AccessObjectType.ControlPoint:
                    stringDictionary = this._queryAPIClient.ControlPointEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Door:
                    stringDictionary = this._queryAPIClient.DoorEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Elevator:
                    stringDictionary = this._queryAPIClient.ElevatorEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Cabinet:
                    stringDictionary = this._queryAPIClient.CabinetEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Holiday:
                    stringDictionary = this._queryAPIClient.HolidayEnumerate(authUserName, password);
                    break;
                case AccessObjectType.TimeZone:
                    stringDictionary = this._queryAPIClient.TimeZoneEnumerate(authUserName, password);
                    break;
                case AccessObjectType.GlobalDoorGroup:
                    stringDictionary = this._queryAPIClient.GlobalDoorGroupEnumerate(authUserName, password);
                    break;
                case AccessObjectType.GlobalElevatorGroup:
                    stringDictionary = this._queryAPIClient.GlobalElevatorGroupEnumerate(authUserName, password);
                    break;
                case AccessObjectType.GlobalControlPoint:
                    stringDictionary = this._queryAPIClient.GlobalControlPointEnumerate(authUserName, password);
                    break;
                case AccessObjectType.GlobalMonitorPoint:
                    stringDictionary = this._queryAPIClient.GlobalMonitorPointEnumerate(authUserName, password);
                    break;
                case AccessObjectType.GlobalAlarmPoint:
                    stringDictionary = this._queryAPIClient.GlobalAlarmPointEnumerate(authUserName, password);
                    break;
                case AccessObjectType.IndicatorIcon:
                    stringDictionary = this._queryAPIClient.IndicatorIconEnumerate(authUserName, password);
                    break;
                // Unlike ReadObject, the three linked lock types are enumerated through separate
                // operations, so each list holds only its own kind.
                case AccessObjectType.LinkedSchlageControl:
                    stringDictionary = this._queryAPIClient.LinkedSchlageControlEnumerate(authUserName, password);
                    break;
                case AccessObjectType.LinkedEngageNde:
                    stringDictionary = this._queryAPIClient.LinkedEngageNdeEnumerate(authUserName, password);
                    break;
                case AccessObjectType.LinkedEngageLe:
                    stringDictionary = this._queryAPIClient.LinkedEngageLeEnumerate(authUserName, password);
                    break;
                case AccessObjectType.Building:
                    // Buildings arrive as a list of objects rather than a dictionary, so they are
                    // reshaped into BuildingId to Name to match the other cases. For example,
                    // buildings {3, "North"} and {7, "South"} become {3: "North", 7: "South"}.
                    // ToDictionary throws ArgumentException if two buildings share a BuildingId.
                    stringDictionary = this._queryAPIClient.EnumerateBuildings(authUserName, password).ToDictionary(x => x.BuildingId, y => y.Name);
                    break;
            }
            // Returned without copying, so the caller receives the dictionary the proxy produced,
            // or the null from an unmatched type.
            return stringDictionary;
        }

        /// <summary>Gets the sites.</summary>
        /// <returns>Site list</returns>
        public Dictionary<short, string> SiteEnumerate(
          string authUserName,
          string password)
        {
            // Same operation as the Site case of EnumerateTypeObjects, offered as a direct entry
            // point for callers that already know the type.
            return this._queryAPIClient.SiteEnumerate(authUserName, password);
        }

        /// <summary>Gets site details.</summary>
        /// <param name="siteId">Site ID to get details for</param>
        /// <returns>Site details</returns>
        public Site SiteRead(string authUserName, string password, short siteId)
        {
            // Typed counterpart of ReadObject's Site case; it returns Site directly, so no cast
            // from ApiBaseObject is needed.
            return this._queryAPIClient.SiteRead(authUserName, password, siteId);
        }

        /// <summary>List children for a site</summary>
        /// <param name="siteId">Site ID to get children for</param>
        /// <returns>List of child channel</returns>
        public Dictionary<short, string> EnumChannelsForSite(string authUserName, string password, short siteId)
        {
            // First step of the parent-to-child listings here: site to channels, channel to
            // controllers, controller to io boards and points, and io board to inputs, outputs and
            // readers. Each listing takes the parent's short id.
            return this._queryAPIClient.EnumChannelsForSite(authUserName, password, siteId);
        }

        /// <summary>Gets list of channels.</summary>
        /// <returns>Channel list</returns>
        public Dictionary<short, string> ChannelEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.ChannelEnumerate(authUserName, password);
        }

        /// <summary>Gets channel details.</summary>
        /// <param name="channelId">channelId to get details for</param>
        /// <returns>Channel details</returns>
        public Channel ChannelRead(string authUserName, string password, short channelId)
        {
            // Returns the concrete Channel type that ReadObject would return as ApiBaseObject for
            // a Channel node.
            return this._queryAPIClient.ChannelRead(authUserName, password, channelId);
        }

        /// <summary>List children for a channel</summary>
        /// <param name="channelId">Channel ID to get children for</param>
        /// <returns>List of child controller</returns>
        public Dictionary<short, string> EnumControllersForChannel(string authUserName, string password, short channelId)
        {
            // The controllerId arguments of the per-controller listings below are short, the same
            // key type as this dictionary.
            return this._queryAPIClient.EnumControllersForChannel(authUserName, password, channelId);
        }

        /// <summary>Gets list of controllers.</summary>
        /// <returns>Controller list</returns>
        public Dictionary<short, string> ControllerEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.ControllerEnumerate(authUserName, password);
        }

        /// <summary>Gets controller details.</summary>
        /// <param name="controllerId">controllerId to get details for</param>
        /// <returns>Controller details</returns>
        public Controller ControllerRead(string authUserName, string password, short controllerId)
        {
            // Typed counterpart of ReadObject's Controller case.
            return this._queryAPIClient.ControllerRead(authUserName, password, controllerId);
        }

        /// <summary>List children for a controlller</summary>
        /// <param name="controllerId">Controller ID to get children for</param>
        /// <returns>List of child io boards</returns>
        public Dictionary<short, string> EnumIoBoardsForController(string authUserName, string password, short controllerId)
        {
            // First of five per-controller listings; each sends only the controller id and returns
            // a short-keyed dictionary.
            return this._queryAPIClient.EnumIoBoardsForController(authUserName, password, controllerId);
        }

        /// <summary>List children for a controlller</summary>
        /// <param name="controllerId">Controller ID to get children for</param>
        /// <returns>List of child monitor points</returns>
        public Dictionary<short, string> EnumMonitorPointsForController(string authUserName, string password, short controllerId)
        {
            return this._queryAPIClient.EnumMonitorPointsForController(authUserName, password, controllerId);
        }

        /// <summary>List children for a controlller</summary>
        /// <param name="controllerId">Controller ID to get children for</param>
        /// <returns>List of child control points</returns>
        public Dictionary<short, string> EnumControlPointsController(string authUserName, string password, short controllerId)
        {
            // The method name mirrors the proxy operation it calls.
            return this._queryAPIClient.EnumControlPointsController(authUserName, password, controllerId);
        }

        /// <summary>List children for a controlller</summary>
        /// <param name="controllerId">Controller ID to get children for</param>
        /// <returns>List of child doors</returns>
        public Dictionary<short, string> EnumDoorsForController(string authUserName, string password, short controllerId)
        {
            // Doors here are limited to one controller; DoorEnumerate lists them all.
            return this._queryAPIClient.EnumDoorsForController(authUserName, password, controllerId);
        }

        /// <summary>List children for a controlller</summary>
        /// <param name="controllerId">Controller ID to get children for</param>
        /// <returns>List of child elevator</returns>
        public Dictionary<short, string> EnumElevatorsForController(string authUserName, string password, short controllerId)
        {
            return this._queryAPIClient.EnumElevatorsForController(authUserName, password, controllerId);
        }

        /// <summary>Gets io board list.</summary>
        /// <returns>io board list</returns>
        public Dictionary<short, string> IoBoardEnumerate(
          string authUserName,
          string password)
        {
            // Same operation as the IoBoard case of EnumerateTypeObjects.
            return this._queryAPIClient.IoBoardEnumerate(authUserName, password);
        }

        /// <summary>Gets io board details.</summary>
        /// <param name="ioBoardId">IoBoardId to get details for</param>
        /// <returns>Io board details</returns>
        public IoBoard IoBoardRead(string authUserName, string password, short ioBoardId)
        {
            // Typed counterpart of ReadObject's IoBoard case.
            return this._queryAPIClient.IoBoardRead(authUserName, password, ioBoardId);
        }

        /// <summary>List children for a io board</summary>
        /// <param name="ioBoardId">IoBoard ID to get children for</param>
        /// <returns>List of child inputs</returns>
        public Dictionary<short, string> EnumInputsForIoBoard(string authUserName, string password, short ioBoardId)
        {
            // Inputs, outputs and readers each have their own per-board listing, so covering a
            // whole board takes three calls.
            return this._queryAPIClient.EnumInputsForIoBoard(authUserName, password, ioBoardId);
        }

        /// <summary>List children for a io board</summary>
        /// <param name="ioBoardId">IoBoard ID to get children for</param>
        /// <returns>List of child outputs</returns>
        public Dictionary<short, string> EnumOutputsForIoBoard(string authUserName, string password, short ioBoardId)
        {
            return this._queryAPIClient.EnumOutputsForIoBoard(authUserName, password, ioBoardId);
        }

        /// <summary>List children for a io board</summary>
        /// <param name="ioBoardId">IoBoard ID to get children for</param>
        /// <returns>List of child readers</returns>
        public Dictionary<short, string> EnumReadersForIoBoard(string authUserName, string password, short ioBoardId)
        {
            return this._queryAPIClient.EnumReadersForIoBoard(authUserName, password, ioBoardId);
        }

        /// <summary>Gets input list.</summary>
        /// <returns>input list</returns>
        public Dictionary<short, string> InputEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.InputEnumerate(authUserName, password);
        }

        /// <summary>Gets input details.</summary>
        /// <param name="inputId">InputId to get details for</param>
        /// <returns>Input details</returns>
        public InputPoint InputRead(string authUserName, string password, short inputId)
        {
            // Returns InputPoint, the type ReadObject yields for an Input node.
            return this._queryAPIClient.InputRead(authUserName, password, inputId);
        }

        /// <summary>Gets output list.</summary>
        /// <returns>output list</returns>
        public Dictionary<short, string> OutputEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.OutputEnumerate(authUserName, password);
        }

        /// <summary>Gets output details.</summary>
        /// <param name="outputId">OutputId to get details for</param>
        /// <returns>Output details</returns>
        public OutputPoint OutputRead(string authUserName, string password, short outputId)
        {
            // Returns OutputPoint, the type ReadObject yields for an Output node.
            return this._queryAPIClient.OutputRead(authUserName, password, outputId);
        }

        /// <summary>Gets reader list.</summary>
        /// <returns>reader list</returns>
        public Dictionary<short, string> ReaderEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.ReaderEnumerate(authUserName, password);
        }

        /// <summary>Gets reader details.</summary>
        /// <param name="readerId">readerId to get details for</param>
        /// <returns>Reader details</returns>
        public Reader ReaderRead(string authUserName, string password, short readerId)
        {
            // Typed counterpart of ReadObject's Reader case.
            return this._queryAPIClient.ReaderRead(authUserName, password, readerId);
        }

        /// <summary>Gets monitor point list.</summary>
        /// <returns>monitor point list</returns>
        public Dictionary<short, string> MonitorPointEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.MonitorPointEnumerate(authUserName, password);
        }

        /// <summary>Gets monitor point details.</summary>
        /// <param name="monitorPointId">monitorPointId to get details for</param>
        /// <returns>Monitor point details</returns>
        public MonitorPoint MonitorPointRead(string authUserName, string password, short monitorPointId)
        {
            // Typed counterpart of ReadObject's MonitorPoint case.
            return this._queryAPIClient.MonitorPointRead(authUserName, password, monitorPointId);
        }

        /// <summary>Gets control point list.</summary>
        /// <returns>control point list</returns>
        public Dictionary<short, string> ControlPointEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.ControlPointEnumerate(authUserName, password);
        }

        /// <summary>Gets control point details.</summary>
        /// <param name="controlPointId">controlPointId to get details for</param>
        /// <returns>Control point details</returns>
        public ControlPoint ControlPointRead(string authUserName, string password, short controlPointId)
        {
            // Typed counterpart of ReadObject's ControlPoint case.
            return this._queryAPIClient.ControlPointRead(authUserName, password, controlPointId);
        }

        /// <summary>Gets door list.</summary>
        /// <returns>door list</returns>
        public Dictionary<short, string> DoorEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.DoorEnumerate(authUserName, password);
        }

        /// <summary>Gets door details.</summary>
        /// <param name="doorId">doorId to get details for</param>
        /// <returns>door details</returns>
        public Door DoorRead(string authUserName, string password, short doorId)
        {
            // Typed counterpart of ReadObject's Door case.
            return this._queryAPIClient.DoorRead(authUserName, password, doorId);
        }

        /// <summary>Gets elevator list.</summary>
        /// <returns>elevator list</returns>
        public Dictionary<short, string> ElevatorEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.ElevatorEnumerate(authUserName, password);
        }

        /// <summary>Gets elevator details.</summary>
        /// <param name="elevatorId">elevatorId to get details for</param>
        /// <returns>elevator details</returns>
        public Elevator ElevatorRead(string authUserName, string password, short elevatorId)
        {
            // Typed counterpart of ReadObject's Elevator case.
            return this._queryAPIClient.ElevatorRead(authUserName, password, elevatorId);
        }

        /// <summary>Gets cabinet list.</summary>
        /// <returns>cabinet list</returns>
        public Dictionary<short, string> CabinetEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.CabinetEnumerate(authUserName, password);
        }

        /// <summary>Gets cabinet details.</summary>
        /// <param name="nodeId">nodeId to get details for</param>
        /// <returns>Cabinet details</returns>
        public Cabinet CabinetRead(string authUserName, string password, short nodeId)
        {
            // The parameter is the cabinet's node id, the same value ReadObject passes from
            // node.NodeId.
            return this._queryAPIClient.CabinetRead(authUserName, password, nodeId);
        }

        /// <summary>Gets indicator icon list.</summary>
        /// <returns>indicator icon list</returns>
        public Dictionary<short, string> IndicatorIconEnumerate(
          string authUserName,
          string password)
        {
            // Same operation as the IndicatorIcon case of EnumerateTypeObjects.
            return this._queryAPIClient.IndicatorIconEnumerate(authUserName, password);
        }

        /// <summary>Gets point list for an indicator icon.</summary>
        /// <returns>point list</returns>
        public Dictionary<short, string> IndicatorIconPointEnumerate(
          string authUserName,
          string password,
          short nodeId)
        {
            // Goes from an icon to its points using only the icon's node id;
            // IndicatorIconEnumerateFromPointId goes the other way.
            return this._queryAPIClient.IndicatorIconPointEnumerate(authUserName, password, nodeId);
        }

        /// <summary>Gets indicator icon list for a point.</summary>
        /// <returns>indicator icon list</returns>
        public Dictionary<short, string> IndicatorIconEnumerateFromPointId(
          string authUserName,
          string password,
          short nodeId,
          short namespaceId)
        {
            // A point is named by node id plus namespace id, and the arguments go in that order,
            // the reverse of NodeRead's (namespaceId, nodeId). Swapping them compiles silently
            // because both are short.
            return this._queryAPIClient.IndicatorIconEnumerateFromPointId(authUserName, password, nodeId, namespaceId);
        }

        /// <summary>Gets indicator icon details.</summary>
        /// <param name="nodeId">nodeId to get details for</param>
        /// <returns>Indicator icon details</returns>
        public Indicator_Icon IndicatorIconRead(string authUserName, string password, short nodeId)
        {
            // Returns Indicator_Icon, the type ReadObject yields for an IndicatorIcon node.
            return this._queryAPIClient.IndicatorIconRead(authUserName, password, nodeId);
        }

        /// <summary>Gets monitor point group list.</summary>
        /// <returns>monitor point group list</returns>
        public Dictionary<short, string> MonitorPointGroupEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.MonitorPointGroupEnumerate(authUserName, password);
        }

        /// <summary>Gets monitor point group details.</summary>
        /// <param name="monitorPointGroupId">monitorPointGroupId to get details for</param>
        /// <returns>Monitor point group details</returns>
        public MonitorPointGroup MonitorPointGroupRead(
          string authUserName,
          string password,
          short monitorPointGroupId)
        {
            // Typed counterpart of ReadObject's MonitorPointGroup case.
            return this._queryAPIClient.MonitorPointGroupRead(authUserName, password, monitorPointGroupId);
        }

        /// <summary>Gets monitor point list for group.</summary>
        /// <param name="monitorPointGroupId">monitorPointGroupId to get details for</param>
        /// <returns>Dictionary of monitor point names with their id.</returns>
        public Dictionary<short, string> EnumerateMonitorPointsForMonitorPointGroup(
          string authUserName,
          string password,
          short monitorPointGroupId)
        {
            // Monitor points and doors of a group come from two different operations, so listing a
            // group's full contents takes two calls.
            return this._queryAPIClient.EnumMonitorPointsForGroup(authUserName, password, monitorPointGroupId);
        }

        /// <summary>Gets door list for group.</summary>
        /// <param name="monitorPointGroupId">monitorPointGroupId to get details for</param>
        /// <returns>Dictionary of door names with their id.</returns>
        public Dictionary<short, string> EnumerateDoorsForMonitorPointGroup(
          string authUserName,
          string password,
          short monitorPointGroupId)
        {
            // Doors of a monitor point group come from their own operation rather than the group's
            // monitor point listing.
            return this._queryAPIClient.EnumDoorsForMpg(authUserName, password, monitorPointGroupId);
        }

        /// <summary>Gets global alarm group list.</summary>
        /// <returns>globalAlarmPoint list</returns>
        public Dictionary<short, string> GlobalAlarmPointEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.GlobalAlarmPointEnumerate(authUserName, password);
        }

        /// <summary>Gets global alarm point details.</summary>
        /// <param name="globalAlarmPointId">globalAlarmPointId to get details for</param>
        /// <returns>Global alarm point group details</returns>
        public GlobalAlarmPointGroup GlobalAlarmPointRead(
          string authUserName,
          string password,
          short globalAlarmPointId)
        {
            // Returns GlobalAlarmPointGroup, the type ReadObject yields for a GlobalAlarmPoint
            // node.
            return this._queryAPIClient.GlobalAlarmPointRead(authUserName, password, globalAlarmPointId);
        }

        /// <summary>Gets monitor point list for group.</summary>
        /// <param name="globalAlarmPointGroupId">globalAlarmPointGroupId to get details for</param>
        /// <returns>Dictionary of monitor point names with their id.</returns>
        public Dictionary<short, string> EnumerateMonitorPointsForGlobalAlarmPointGroup(
          string authUserName,
          string password,
          short globalAlarmPointGroupId)
        {
            // Monitor points and doors of an alarm point group are fetched by separate operations,
            // each taking the group id.
            return this._queryAPIClient.EnumMonitorPointsForAlarmPointGroup(authUserName, password, globalAlarmPointGroupId);
        }

        /// <summary>Gets door list for group.</summary>
        /// <param name="globalAlarmPointGroupId">globalAlarmPointGroupId to get details for</param>
        /// <returns>Dictionary of door names with their id.</returns>
        public Dictionary<short, string> EnumerateDoorsForGlobalAlarmPointGroup(
          string authUserName,
          string password,
          short globalAlarmPointGroupId)
        {
            // Companion to the monitor point listing above for the same group id.
            return this._queryAPIClient.EnumDoorPointsForAlarmPointGroup(authUserName, password, globalAlarmPointGroupId);
        }

        /// <summary>Gets global monitor point group list.</summary>
        /// <returns>globalMonitorPointGroup list</returns>
        public Dictionary<short, string> GlobalMonitorPointEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.GlobalMonitorPointEnumerate(authUserName, password);
        }

        /// <summary>Gets global monitor point details.</summary>
        /// <param name="globalMonitorPointId">globalMonitorPointId to get details for</param>
        /// <returns>Monitor point group details</returns>
        public GlobalMonitorPointGroup GlobalMonitorPointRead(
          string authUserName,
          string password,
          short globalMonitorPointId)
        {
            // Returns GlobalMonitorPointGroup, the type ReadObject yields for a GlobalMonitorPoint
            // node.
            return this._queryAPIClient.GlobalMonitorPointRead(authUserName, password, globalMonitorPointId);
        }

        /// <summary>Gets monitor point list for group.</summary>
        /// <param name="globalMonitorPointGroupId">globalMonitorPointGroupId to get details for</param>
        /// <returns>Dictionary of monitor point names with their id.</returns>
        public Dictionary<short, string> EnumerateMonitorPointsForGlobalMonitorPointGroup(
          string authUserName,
          string password,
          short globalMonitorPointGroupId)
        {
            // Calls the same proxy operation as EnumerateMonitorPointsForMonitorPointGroup; only
            // the argument name differs.
            return this._queryAPIClient.EnumMonitorPointsForGroup(authUserName, password, globalMonitorPointGroupId);
        }

        /// <summary>Gets global control point group list.</summary>
        /// <returns>globalControlPointGroup list</returns>
        public Dictionary<short, string> GlobalControlPointEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.GlobalControlPointEnumerate(authUserName, password);
        }

        /// <summary>Gets global control point details.</summary>
        /// <param name="globalControlPointId">globalControlPointId to get details for</param>
        /// <returns>Control point group details</returns>
        public GlobalControlPointGroup GlobalControlPointRead(
          string authUserName,
          string password,
          short globalControlPointId)
        {
            // Returns GlobalControlPointGroup, the type ReadObject yields for a GlobalControlPoint
            // node.
            return this._queryAPIClient.GlobalControlPointRead(authUserName, password, globalControlPointId);
        }

        /// <summary>Gets control point list for group.</summary>
        /// <param name="globalControlPointGroupId">globalControlPointGroupId to get details for</param>
        /// <returns>Dictionary of control point Ids with their names.</returns>
        public Dictionary<short, string> EnumerateControlPointsForGlobalControlPointGroup(
          string authUserName,
          string password,
          short globalControlPointGroupId)
        {
            // Member control points of one global group, selected by the group's short id.
            return this._queryAPIClient.EnumControlPointsForGroup(authUserName, password, globalControlPointGroupId);
        }

        /// <summary>Gets global door group list.</summary>
        /// <returns>globalDoorGroup list</returns>
        public Dictionary<short, string> GlobalDoorGroupEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.GlobalDoorGroupEnumerate(authUserName, password);
        }

        /// <summary>Gets global door group details.</summary>
        /// <param name="globalDoorGroupId">globalDoorGroupId to get details for</param>
        /// <returns>Door group details</returns>
        public GlobalDoorGroup GlobalDoorGroupRead(
          string authUserName,
          string password,
          short globalDoorGroupId)
        {
            // Typed counterpart of ReadObject's GlobalDoorGroup case.
            return this._queryAPIClient.GlobalDoorGroupRead(authUserName, password, globalDoorGroupId);
        }

        /// <summary>Gets door list for group.</summary>
        /// <param name="globalDoorGroupId">globalDoorGroupId to get details for</param>
        /// <returns>Dictionary of door names with their id.</returns>
        public Dictionary<short, string> EnumerateDoorsForGlobalDoorGroup(
          string authUserName,
          string password,
          short globalDoorGroupId)
        {
            // Member doors of one global door group, selected by its short id.
            return this._queryAPIClient.EnumDoorsForGroup(authUserName, password, globalDoorGroupId);
        }

        /// <summary>Gets global elevator group list.</summary>
        /// <returns>globalElevatorGroup list</returns>
        public Dictionary<short, string> GlobalElevatorGroupEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.GlobalElevatorGroupEnumerate(authUserName, password);
        }

        /// <summary>Gets global elevator group details.</summary>
        /// <param name="globalElevatorGroupId">globalElevatorGroupId to get details for</param>
        /// <returns>Elevator group details</returns>
        public GlobalElevatorGroup GlobalElevatorGroupRead(
          string authUserName,
          string password,
          short globalElevatorGroupId)
        {
            // Typed counterpart of ReadObject's GlobalElevatorGroup case.
            return this._queryAPIClient.GlobalElevatorGroupRead(authUserName, password, globalElevatorGroupId);
        }

        /// <summary>Gets elevator list for group.</summary>
        /// <param name="globalElevatorGroupId">globalElevatorGroupId to get details for</param>
        /// <returns>Dictionary of elevator names with their id.</returns>
        public Dictionary<short, string> EnumerateElevatorsForGlobalElevatorGroup(
          string authUserName,
          string password,
          short globalElevatorGroupId)
        {
            // Member elevators of one global elevator group, selected by its short id.
            return this._queryAPIClient.EnumElevatorsForGroup(authUserName, password, globalElevatorGroupId);
        }

        /// <summary>Gets Access Area list.</summary>
        /// <returns>AccessArea list</returns>
        public Dictionary<short, string> AccessAreaEnumrate(
          string authUserName,
          string password)
        {
            // Forwards to AccessAreaEnumerate, the same operation as the AccessArea case of
            // EnumerateTypeObjects, despite the wrapper's own spelling.
            return this._queryAPIClient.AccessAreaEnumerate(authUserName, password);
        }

        /// <summary>Gets Access Area details.</summary>
        /// <param name="accessAreaId">AccessAreaId to get details for</param>
        /// <returns>AccessArea details</returns>
        public AccessArea AccessAreaRead(string authUserName, string password, short accessAreaId)
        {
            // Typed counterpart of ReadObject's AccessArea case.
            return this._queryAPIClient.AccessAreaRead(authUserName, password, accessAreaId);
        }

        /// <summary>Gets time zone list.</summary>
        /// <returns>time zone list</returns>
        public Dictionary<short, string> TimeZoneEnumerate(
          string authUserName,
          string password)
        {
            return this._queryAPIClient.TimeZoneEnumerate(authUserName, password);
        }

        /// <summary>Gets time zone details.</summary>
        /// <param name="timeZoneId">timeZoneId to get details for</param>
        /// <returns>Time zone details</returns>
        public TimeZone TimeZoneRead(string authUserName, string password, short timeZoneId)
        {
            // Returns the API TimeZone type through the alias at the top of the file, not
            // System.TimeZone.
            return this._queryAPIClient.TimeZoneRead(authUserName, password, timeZoneId);
        }

        /// <summary>Gets time zone interval details.</summary>
        /// <param name="timeZoneId">timeZoneId to get details for</param>
        /// <returns>Time zone interval details</returns>
        public TimeZoneInterval TimeZoneIntervalRead(string authUserName, string password, short timeZoneId)
        {
            // Takes the time zone id named in the parameter and passes it on unchanged.
            return this._queryAPIClient.TimeZoneIntervalRead(authUserName, password, timeZoneId);
        }

        /// <summary>Gets controller list for time zone</summary>
        /// <param name="timeZoneId">TimeZone ID to get children for</param>
        /// <returns>List of controllers</returns>
        public Dictionary<short, string> EnumerateControllersForTimeZone(string authUserName, string password, short timeZoneId)
        {
            // Lists controllers for one time zone; together with the interval and holiday listings
            // below, it covers what relates to a single time zone.
            return this._queryAPIClient.EnumControllersForTimeZone(authUserName, password, timeZoneId);
        }

        /// <summary>Gets interval list for time zone</summary>
        /// <param name="timeZoneId">TimeZone ID to get children for</param>
        /// <returns>List of time zone intervals</returns>
        public Dictionary<short, string> EnumerateIntervalsForTimeZone(string authUserName, string password, short timeZoneId)
        {
            return this._queryAPIClient.EnumIntervalsForTimeZone(authUserName, password, timeZoneId);
        }

        /// <summary>Gets holiday list for time zone</summary>
        /// <param name="timeZoneId">TimeZoneId ID to get children for</param>
        /// <returns>List of holidays</returns>
        public Dictionary<short, string> EnumerateHolidaysForTimeZone(string authUserName, string password, short timeZoneId)
        {
            // Holidays can be listed per time zone here or per interval in the next method; the
            // two take different ids.
            return this._queryAPIClient.EnumHolidaysForTimeZone(authUserName, password, timeZoneId);
        }

        /// <summary>Gets holiday list for time zone interval</summary>
        /// <param name="timeZoneIntervalId">TimeZoneIntervalId ID to get children for</param>
        /// <returns>List of holidays</returns>
        public Dictionary<short, string> EnumerateHolidaysForTimeZoneInterval(string authUserName, string password, short timeZoneIntervalId)
        {
            // Takes an interval id, not a time zone id, even though both are short.
            return this._queryAPIClient.EnumHolidaysForTimeZoneInterval(authUserName, password, timeZoneIntervalId);
        }

        /// <summary>Gets holiday list.</summary>
        /// <returns>Holiday list</returns>
        public Dictionary<short, string> HolidayEnumerate(
          string authUserName,
          string password)
        {
            // Same operation as the Holiday case of EnumerateTypeObjects.
            return this._queryAPIClient.HolidayEnumerate(authUserName, password);
        }

        /// <summary>Gets holiday details.</summary>
        /// <param name="holidayId">holidayId to get details for</param>
        /// <returns>Holiday details</returns>
        public Holiday HolidayRead(string authUserName, string password, short holidayId)
        {
            // Typed counterpart of ReadObject's Holiday case.
            return this._queryAPIClient.HolidayRead(authUserName, password, holidayId);
        }

        public AcrMode[] AcrModeEnumerate(string authUserName, string password)
        {
            // LINQ ToArray copies the proxy's sequence into a new array, so callers can change the
            // result without affecting anything the proxy holds.
            return this._queryAPIClient.AcrModeEnumerate(authUserName, password).ToArray();
        }

        public TimeZoneCommand[] TimeZoneCommandEnumerate(string authUserName, string password)
        {
            // Copied into a new array in the same way as AcrModeEnumerate.
            return this._queryAPIClient.TimeZoneCommandEnumerate(authUserName, password).ToArray();
        }

        /// <summary>Gets cached point status.</summary>
        /// <returns>True if point status found</returns>
        public bool GetCachedPointStatus(
          string authUserName,
          string password,
          Node node,
          out string statusOne,
          out string statusTwo,
          out List<KeyValuePair<string, string>> statusList)
        {
            // The proxy operation takes its out parameters first. This wrapper puts them after the
            // inputs and takes the point's identity from node.NamespaceId and node.NodeId, so a
            // null node throws before any call.
            return this._queryAPIClient.GetCachedPointStatus(out statusOne, out statusTwo, out statusList, authUserName, password, node.NamespaceId, node.NodeId);
        }

        public bool SetCachedPointStatus(
          string authUserName,
          string password,
          short nameSpaceID,
          short nodeID,
          [Localizable(false)] string statusOne,
          [Localizable(false)] string statusTwo,
          List<KeyValuePair<string, string>> statusList)
        {
            // Mirror of GetCachedPointStatus, but the point is given as raw namespace and node ids
            // rather than a Node. The bool comes from the service unchanged.
            return this._queryAPIClient.SetCachedPointStatus(authUserName, password, nameSpaceID, nodeID, statusOne, statusTwo, statusList);
        }

        internal bool RequestControllerStatus(string authUserName, string password, Node node)
        {
            // Each Request...Status method below sends one node's namespace and node id to a
            // type-specific status operation and returns the service's bool. Nothing checks
            // node.ObjectType, so the caller must pick the method that matches it.
            return this._queryAPIClient.StatusRequest_Controller(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestControlPointStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_ControlPoint(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestMonitorPointStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_MonitorPoint(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestIoBoardStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_IoBoard(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestDoorStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_Door(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestDoorGroupStatus(string authUserName, string password, Node node)
        {
            // Door groups get their own status operation, distinct from the single-door one above.
            return this._queryAPIClient.StatusRequest_DoorGroup(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestElevatorStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_Elevator(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestCabinetStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_Cabinet(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestIndicatorIconStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_IndicatorIcon(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestAlarmPointGroupStatus(string authUserName, string password, Node node)
        {
            // Alarm point groups and monitor point groups use separate status operations, even
            // though both are groups of points.
            return this._queryAPIClient.StatusRequest_AlarmPointGroup(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestMonitorPointGroupStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_MonitorPointGroup(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestAccessAreaStatus(string authUserName, string password, Node node)
        {
            return this._queryAPIClient.StatusRequest_AccessArea(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal bool RequestTimeZoneStatus(string authUserName, string password, Node node)
        {
            // The last of the status requests; like the others, it throws NullReferenceException
            // for a null node.
            return this._queryAPIClient.StatusRequest_TimeZone(authUserName, password, node.NamespaceId, node.NodeId);
        }

        internal List<AlarmNote> RetrieveNotesForAlarm(string authUserName, string password, long alarmId)
        {
            // Alarm ids are long, unlike the short node ids used elsewhere. The proxy's result is
            // copied into a new List.
            return this._queryAPIClient.AlarmAck_RetrieveNotesForAlarm(authUserName, password, alarmId).ToList();
        }

        internal List<AlarmDetail> RetrieveAlarmDetails(string authUserName, string password)
        {
            // Takes no alarm id, so the set of alarms returned depends only on the API
            // credentials.
            return this._queryAPIClient.AlarmAck_RetrieveAlarmDetails(authUserName, password).ToList();
        }

        internal List<AlarmResponse> RetrieveAlarmResponses(string authUserName, string password, AlarmDetail alarmDetail)
        {
            // Only the alarm's SourceTypeId and TransactionTypeId are sent, never its AlarmId. Two
            // alarms with the same pair therefore get the same responses for the same credentials.
            return this._queryAPIClient.AlarmAck_RetrieveAlarmResponses(authUserName, password, alarmDetail.SourceTypeId, alarmDetail.TransactionTypeId).ToList();
        }

        /// <summary>
        /// authUserName and authPassword authenticate the API call, while username and password are
        /// passed separately as the operator's own credentials. The service's verdict on the
        /// operator comes back as the UserValidationResult.
        /// </summary>
        internal UserValidationResult AddAlarmNote(
          string authUserName,
          string authPassword,
          string username,
          string password,
          AlarmDetail apiAlarm,
          AlarmResponse response)
        {
            var result = UserValidationResult.InvalidRequest;
            // A null response returns InvalidRequest without contacting the service. Because
            // apiAlarm is only read inside this branch, a null apiAlarm with a null response also
            // returns InvalidRequest.
            if (response != null)
            {
                // Sends the response's text and its Id with the flag set to true; the free-text
                // overload sends false and an Id of 0 instead.
                result = this._queryAPIClient.AlarmAck_AddNoteToAlarm(authUserName, authPassword, apiAlarm.AlarmId, username, password, true, response.Response, response.Id);
            }
            return result;
        }

        internal UserValidationResult AddAlarmNote(
          string authUserName,
          string authPassword,
          string username,
          string password,
          AlarmDetail apiAlarm,
          string noteText)
        {
            // No null checks: a null apiAlarm throws NullReferenceException before the call, and
            // noteText is sent as given.
            return this._queryAPIClient.AlarmAck_AddNoteToAlarm(authUserName, authPassword, apiAlarm.AlarmId, username, password, false, noteText, 0);
        }

        /// <summary>
        /// Checks an operator's credentials without the API-level credential pair the other calls
        /// use. The result starts as InvalidServiceCall and keeps that value when the proxy is
        /// Closed or when anything throws, including a missing proxy or a communication failure.
        /// </summary>
        public UserValidationResult ValidateUser(string username, string password)
        {
            UserValidationResult result = UserValidationResult.InvalidServiceCall;
            try
            {
                // Any state other than Closed goes ahead, including Created, where the WCF client
                // opens the channel on its first call.
                if (this._queryAPIClient.State != CommunicationState.Closed)
                {
                    var salt = this._queryAPIClient.GetUserSalt(username);
                    // The salt decides what is sent. If the service returns exactly the literal
                    // ":1:", the password goes through unchanged; any other salt is hashed with
                    // the password by CreatePasswordHash. For salt "x7" and password "pw", the
                    // value sent is the hash of "pwx7".
                    string userPasswordHash = salt == ":1:" ? password : this.CreatePasswordHash(password, salt);
                    // Receives the hash or the unchanged password chosen above, not the two
                    // together.
                    result = this._queryAPIClient.ValidateUser(username, userPasswordHash);
                }
            }
            catch (Exception)
            {
            }
            // Holds the service's answer when the call succeeded, and otherwise
            // InvalidServiceCall, so callers cannot tell a closed channel from an exception by
            // this value.
            return result;
        }

        internal string CreatePasswordHash(string pwd, string salt)
        {
            // Appends the salt to the password, encodes the text as UTF-8, takes the 16-byte MD5
            // digest and Base64-encodes it, so the result is always 24 characters ending in "==".
            // Changing the concatenation order or the encoding changes every hash, so it must stay
            // in step with the service.
            return Convert.ToBase64String(new MD5CryptoServiceProvider().ComputeHash(Encoding.UTF8.GetBytes(pwd + salt)));
        }
        internal string GetUserSalt(string username)
        {
            // The same salt lookup ValidateUser makes, exposed so code in this assembly can hash a
            // password the way ValidateUser does.
            return this._queryAPIClient.GetUserSalt(username);
        }

        internal bool UserCanClearAlarm(string authUserName, string password, long alarmId, string username)
        {
            // The API pair authenticates the call, and the operator is named by username only,
            // with no operator password.
            return this._queryAPIClient.AlarmAck_UserCanClear(authUserName, password, alarmId, username);
        }

        internal bool UserCanAcknowledgeAlarm(string authUserName, string password, long alarmId, string username)
        {
            // Same shape as UserCanClearAlarm: a per-alarm permission check for a named operator.
            return this._queryAPIClient.AlarmAck_UserCanAcknowledge(authUserName, password, alarmId, username);
        }

        internal bool UserCanAddAlarmNotes(string authUserName, string password, string username)
        {
            // Takes no alarm id, so the answer applies to the user as a whole rather than to one
            // alarm.
            return this._queryAPIClient.AlarmAck_UserCanAddNotes(authUserName, password, username);
        }

        internal UserValidationResult AcknowledgeAlarm(string authUserName, string authPassword, string username, string password, AlarmDetail alarmItem)
        {
            // Only alarmItem.AlarmId is taken from the alarm. The operator's username and password
            // are sent separately, and the service's verdict is returned as is.
            return this._queryAPIClient.AlarmAck_AcknowledgeAlarm(authUserName, authPassword, alarmItem.AlarmId, username, password);
        }

        internal UserValidationResult ClearAlarm(string authUserName, string authPassword, string username, string password, AlarmDetail alarmItem)
        {
            // Same shape as AcknowledgeAlarm, calling the clear operation instead.
            return this._queryAPIClient.AlarmAck_ClearAlarm(authUserName, authPassword, alarmItem.AlarmId, username, password);
        }

        public ProductType ServerProperties(string authUserName, string password)
        {
            // Needs the API credentials, unlike the licence queries below.
            return this._queryAPIClient.ServerProperties(authUserName, password);
        }

        public int TotalNumberOfLicenses()
        {
            // The licence queries take no credentials and forward directly; they still throw
            // NullReferenceException before InitQueryAPIClient.
            return this._queryAPIClient.TotalNumberOfLicenses();
        }

        public bool ExacqIsLicensed()
        {
            return this._queryAPIClient.ExacqIsLicensed();
        }

        public bool RackArmorIsLicensed()
        {
            return this._queryAPIClient.RackArmorIsLicensed();
        }

        public int TotalMobileReaderLicenses()
        {
            // Mobile reader licences are counted by their own operation, separate from the total
            // above.
            return this._queryAPIClient.TotalMobileReaderLicenses();
        }

        public Dictionary<short, string> LinkedEngageNdeEnumerate(string authUserName, string password)
        {
            // Same operation as the LinkedEngageNde case of EnumerateTypeObjects.
            return this._queryAPIClient.LinkedEngageNdeEnumerate(authUserName, password);
        }

        public Dictionary<short, string> LinkedSchlageControlEnumerate(string authUserName, string password)
        {
            // Same operation as the LinkedSchlageControl case of EnumerateTypeObjects.
            return this._queryAPIClient.LinkedSchlageControlEnumerate(authUserName, password);
        }

        public Dictionary<short, string> LinkedEngageLeEnumerate(string authUsername, string password)
        {
            // Same operation as the LinkedEngageLe case of EnumerateTypeObjects.
            return this._queryAPIClient.LinkedEngageLeEnumerate(authUsername, password);
        }

        public Dictionary<Tuple<short, short>, string> LinkedEngageEnumerate(string authUserName, string password)
        {
            // Keys are pairs of shorts rather than one short. Tuple compares by value, so two keys
            // holding the same two numbers are the same key.
            return this._queryAPIClient.LinkedEngageEnumerate(authUserName, password);
        }

        public LinkedEngage LinkedEngageRead(string authUserName, string password, short nodeId)
        {
            // The read operation ReadObject uses for all three linked lock types.
            return this._queryAPIClient.LinkedEngageRead(authUserName, password, nodeId);
        }

        public List<Building> EnumerateBuildings(string username, string password)
        {
            // Returns the building list as the proxy gives it; EnumerateTypeObjects reshapes this
            // same result into BuildingId to Name.
            return this._queryAPIClient.EnumerateBuildings(username, password);
        }
    }
}
