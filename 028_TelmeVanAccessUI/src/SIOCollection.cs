/*
 * Holds the I/O boards of one controller and connects them to live status monitoring. Each
 * constructor takes the controller id from the tree, adds it to the controller online-status map
 * with a false flag, and sets the report type to SIO status. Only the node constructor reads the
 * boards at once. AddChild reserves a free hardware index and then a database id before it builds
 * a board. The filter builders and the status request use the controller id and whatever boards
 * are in the list when they run.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The I/O boards (SIOs) of one controller, with their live status.
    /// </summary>
    public class SIOCollection : AccessMonitoringCollection
    {
        /// <summary>
        /// -1 holds until a constructor runs; both constructors overwrite it with the controller
        /// id.
        /// </summary>
        private readonly short _controllerId = -1;

        public SIOCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
            // The node passed here is the collection's own node, so the controller id is read from
            // its parent.
            _controllerId = nodeCurrent.Parent.Id;
            _mapControllerToOnlineStatus.Add(_controllerId, false);
            // Loads the boards at once. The constructor that takes the controller node below
            // leaves the list empty until Read is called.
            Read();
            _ReportType = StatusReportType.SioStatus;
        }

        /// <summary>
        /// The boards below a controller's tree node.
        /// </summary>
        public SIOCollection(LinkNode parent) : base(parent.Id, parent.AccessObjectLink, "SIO_PER_SCP")
        {
            // Here the node given is the controller itself, so its own Id is used.
            _controllerId = parent.Id;
            _mapControllerToOnlineStatus.Add(_controllerId, false);
            _ReportType = StatusReportType.SioStatus;
        }

        public int SCP_ID
        {
            get { return _controllerId; }
        }

        public override bool IsExposedForMonitorAndControl
        {
            get { return true; }
        }

        /// <summary>
        /// The cast throws InvalidCastException if an item that is not an SIO was put in the list.
        /// </summary>
        public new SIO this[int index]
        {
            get { return (SIO)List[index]; }
            set { List[index] = value; }
        }

        /// <summary>
        /// Sets the most I/O boards the collection holds to the count of the controller type (its
        /// SCPType row); a type with no count leaves it as it is.
        /// </summary>
        public void RecalculateMaxIndex(ScpType scpType)
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Convert.ToInt16 gives the enum's underlying number, so an ScpType with value 3
                // matches the SCPTypes row whose SCPType_ID is 3.
                short typeId = Convert.ToInt16(scpType);
                // FirstOrDefault returns null both when no row matches and when the row's SIOCnt
                // is null, so in either case MaxIndex stays as it was.
                short? sioCount = context.SCPTypes.Where(t => t.SCPType_ID == typeId).Select(t => t.SIOCnt).FirstOrDefault();
                if (sioCount.HasValue)
                {
                    MaxIndex = sioCount.Value;
                }
            }
        }

        public override object AddChild()
        {
            SIO newSio = null;
            try
            {
                // -1 from either finder means no slot is free. The method then returns null and
                // adds nothing.
                int mercuryIndex = FindNextMercuryIndex();
                if (mercuryIndex != -1)
                {
                    int id = FindNextDatabaseID("SIO", "SIO_ID");
                    if (id != -1)
                    {
                        newSio = new SIO(id, mercuryIndex, this);
                        Add(newSio);
                    }
                }
            }
            catch (TelmeVan.Data.IDDataException idEx)
            {
                // An IDDataException is passed on unchanged, and only when the handler asks for
                // it. Otherwise AddChild returns.
                if (AppContext.One.ExHandler.Handle(idEx))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Any other error is traced and wrapped, and it is thrown only if the handler says
                // so.
                var idOpEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
                if (AppContext.One.ExHandler.Handle(idOpEx))
                    throw idOpEx;
            }
            return newSio;
        }

        protected override List<short> GetMercuryIndexes()
        {
            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Rows with no hardware index are left out. The rest are sorted ascending, for
                // example 0, 1, 3, so a gap shows up as the next free index.
                return (from sio in dc.SIOs
                        where sio.Mercury_SIO_Index != null && sio.SCP_ID == _controllerId
                        orderby sio.Mercury_SIO_Index
                        select sio.Mercury_SIO_Index.Value).ToList();
            }
        }

        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            List<short> sioIds;
            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The ids are collected in hardware-index order, and the data context is disposed
                // before any SIO is constructed.
                sioIds = dc.SIOs.Where(sio => sio.SCP_ID == _controllerId).OrderBy(sio => sio.Mercury_SIO_Index).Select(sio => sio.SIO_ID).ToList();
            }
            foreach (var sioId in sioIds)
                Add(new SIO(sioId));
        }

        protected override AccessTransactionSubscriptionFilterSpec BuildTransactionFilterSpecification()
        {
            var spec = new AccessTransactionSubscriptionFilterSpec();
            // Transactions are matched by this panel and by the namespace and node id of each
            // board that is now in the list.
            spec.AddPanelID(_controllerId);
            foreach (AccessBO accessBO in this)
                spec.AddNamespaceIDSourceDBIDPair(accessBO.NameSpaceID, accessBO.Node_ID);
            return spec;
        }

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusFilterSpecification()
        {
            var spec = new AccessHardwareStatusFilterSpec();
            // Only SIO status replies pass, from this panel, and only from the hardware indexes of
            // the boards now loaded.
            spec.AddReplyType(MercurySCPReplyType.MercSCPReplySrSio);
            spec.AddPanelID(_controllerId);
            foreach (AccessBO sio in this)
                spec.AddSourceID(Convert.ToInt16(sio.MercuryIndex));
            return spec;
        }

        protected override void IssueHardwareStatusRequest(short firstIndex, short lastIndex, string computerName)
        {
            // Only the controller id, firstIndex and _StatusesRequested go into the request.
            _IAsi.StatusRequestSio(_controllerId, firstIndex, _StatusesRequested, computerName);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return replyType == MercurySCPReplyType.MercSCPReplySrSio;
        }

        protected override List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(short controllerId)
        {
            // When the controller goes offline, the cached board statuses are updated through the
            // status cache manager, and the resulting reports are returned.
            return _statusCacheManager.UpdateIoBoardCacheForOfflineController(controllerId);
        }
    }
}
