/*
 * Keeps the latest status report for each combination of report type, controller id and database
 * id in one dictionary, so callers can store, look up and patch reports as change-of-state data
 * arrives. Lookups and stores build a fresh StatusCacheKey from the three values and rely on the
 * dictionary's comparer to match it to the stored entry. The Update methods change the cached
 * report object in place, so anyone already holding that report sees the new values. A report must
 * first be stored through ReplaceCachedStatusReport under the same key and with the right reply
 * type before the Update methods are used, or they throw. The offline methods pick one
 * controller's reports of one type, set an offline flag in them and return those same objects.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.ReplyClasses.TransTypes;

namespace TelmeVan.Access.Caching
{
    public class StatusCacheManager
    {
        #region Fields

        /// <summary>
        /// Key equality is decided by the comparer passed here, so a key built fresh for each call
        /// still finds an entry stored earlier whenever that comparer treats the two keys as equal.
        /// Values can be null, because ReplaceCachedStatusReport does not reject a null report.
        /// </summary>
        private Dictionary<StatusCacheKey, SCPReplyStatusReportBase> _mapNodeToReport =
            new Dictionary<StatusCacheKey, SCPReplyStatusReportBase>(new StatusCacheKey.StatusCacheKeyComparer());

        #endregion

        #region Public API

        /// <summary>
        /// Only checks whether the key is present; a key stored with a null report still counts as
        /// cached.
        /// </summary>
        public bool IsStatusReportCached(StatusReportType type, short controllerId, short databaseId)
        {
            var key = new StatusCacheKey
                          {
                              ReportType = type,
                              ControllerId = controllerId,
                              DatabaseId = databaseId
                          };

            return _mapNodeToReport.ContainsKey(key);
        }

        public bool IsStatusReportCached(StatusCacheKey key)
        {
            return _mapNodeToReport.ContainsKey(key);
        }

        /// <summary>
        /// Builds the key and defers to the key overload, which returns null when nothing is
        /// stored.
        /// </summary>
        public SCPReplyStatusReportBase GetStatusReportFromCache(StatusReportType type, short controllerId,
                                                                 short databaseId)
        {
            var key = new StatusCacheKey
                          {
                              ReportType = type,
                              ControllerId = controllerId,
                              DatabaseId = databaseId
                          };

            return GetStatusReportFromCache(key);
        }

        /// <summary>
        /// Finds the controller by scanning for the first entry with the same type and database id.
        /// Dictionary enumeration order is not defined, so if two controllers hold that pair, which
        /// report is returned is not fixed. If nothing matches, controllerId stays -1 and the final
        /// lookup returns null unless a report was stored under controller -1. Example: with only
        /// (Door, controller 3, database 7) cached, a call with (Door, 7) sets controllerId to 3
        /// and returns that report.
        /// </summary>
        public SCPReplyStatusReportBase GetStatusReportFromCache(StatusReportType type, short databaseId)
        {
            var controllerId = (short) -1;
            foreach (var pair in _mapNodeToReport)
            {
                if(pair.Key.DatabaseId == databaseId && pair.Key.ReportType == type)
                {
                    controllerId = pair.Key.ControllerId;
                    break;
                }
            }

            var key = new StatusCacheKey
            {
                ReportType = type,
                ControllerId = controllerId,
                DatabaseId = databaseId
            };

            return GetStatusReportFromCache(key);
        }

        /// <summary>
        /// Checks for the key before indexing so a missing key yields null instead of
        /// KeyNotFoundException; a stored null report also comes back as null.
        /// </summary>
        public SCPReplyStatusReportBase GetStatusReportFromCache(StatusCacheKey key)
        {
            SCPReplyStatusReportBase report = null;
            if (IsStatusReportCached(key))
            {
                report = _mapNodeToReport[key];
            }

            return report;
        }


        /// <summary>
        /// Inserts or overwrites. The old report object is dropped, not updated, so references
        /// taken earlier keep the old values.
        /// </summary>
        public void ReplaceCachedStatusReport(SCPReplyStatusReportBase reportStatusMessage, StatusReportType type,
                                              short controllerId, short databaseId)
        {
            var key = new StatusCacheKey
                          {
                              ReportType = type,
                              ControllerId = controllerId,
                              DatabaseId = databaseId
                          };

            if (_mapNodeToReport.ContainsKey(key))
            {
                _mapNodeToReport[key] = reportStatusMessage;
            }
            else
            {
                _mapNodeToReport.Add(key, reportStatusMessage);
            }
        }

        /// <summary>
        /// The indexer throws KeyNotFoundException if no report is stored for the key, and the cast
        /// throws InvalidCastException if the stored report is not an SCPReplyCommStatus. The same
        /// two failures apply to every Update method below.
        /// </summary>
        public void UpdateStatusControllerCommunication(StatusCacheKey key, TypeSysComm typeSysComm)
        {
            var report = _mapNodeToReport[key];
            var sysReport = (SCPReplyCommStatus)report;

            // The raw error code is cast to the MercurySCPCommErr enum without checking that it is
            // a defined member.
            sysReport.ErrorCode = (MercurySCPCommErr)typeSysComm.ErrorCode;
            sysReport.PreviousPrimaryComm = typeSysComm.PreviousPrimaryComm;
            sysReport.PreviousAlternateComm = typeSysComm.PreviousAlternateComm;
            sysReport.CurrentPrimaryComm = typeSysComm.CurrentPrimaryComm;
            sysReport.CurrentAlternateComm = typeSysComm.CurrentAlternateComm;
        }

        /// <summary>
        /// Tamper changes go to input 1; the power method below writes input 2, so swapping the two
        /// calls swaps the fields.
        /// </summary>
        public void UpdateStatusControllerIdReportTamper(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var idReport = (SCPReplyIDReport)report;
            idReport.SCPInput1State = cosStatus;
        }

        public void UpdateStatusControllerIdReportPower(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var idReport = (SCPReplyIDReport)report;
            idReport.SCPInput2State = cosStatus;
        }

        /// <summary>
        /// The key's DatabaseId is used twice: to find the report and to find the entry inside its
        /// StatusReturnList.
        /// </summary>
        public void UpdateStatusControlPointCos(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var controlPointReport = (SCPReplyAssetSrBase)report;

            DatabaseIdStatus status = null;
            // Stops at the first entry with a matching database id, so any later entry with the
            // same id is left unchanged.
            foreach (var dbStatus in controlPointReport.StatusReturnList)
            {
                if (dbStatus.DatabaseId != key.DatabaseId)
                {
                    continue;
                }

                status = dbStatus;
                break;
            }

            // If no entry matches, the call does nothing and reports no error.
            if (status != null)
            {
                status.Status = cosStatus;
            }
        }

        /// <summary>
        /// Works exactly like UpdateStatusControlPointCos, since both cast to the shared base
        /// SCPReplyAssetSrBase.
        /// </summary>
        public void UpdateStatusMonitorPointCos(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var monitorPointReport = (SCPReplyAssetSrBase)report;

            DatabaseIdStatus status = null;
            foreach (var dbStatus in monitorPointReport.StatusReturnList)
            {
                if (dbStatus.DatabaseId != key.DatabaseId)
                {
                    continue;
                }

                status = dbStatus;
                break;
            }

            if (status != null)
            {
                status.Status = cosStatus;
            }
        }

        /// <summary>
        /// The ACR methods below each write one field of an SCPReplySrAcr and leave the rest of the
        /// report as it was.
        /// </summary>
        public void UpdateStatusAcrRex0(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var acrReport = (SCPReplySrAcr)report;

            acrReport.Rex0Status = cosStatus;
        }

        public void UpdateStatusAcrRex1(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var acrReport = (SCPReplySrAcr)report;

            acrReport.Rex1Status = cosStatus;
        }

        public void UpdateStatusAcrTamper(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var acrReport = (SCPReplySrAcr)report;

            // A tamper change is written to ReaderStatus; the alternate reader's tamper has its
            // own field in the next method.
            acrReport.ReaderStatus = cosStatus;
        }

        public void UpdateStatusAcrAlternateTamper(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var acrReport = (SCPReplySrAcr)report;

            acrReport.AlternateReaderTamper = cosStatus;
        }

        /// <summary>
        /// Access point and door status are written together, so both always come from the same
        /// event.
        /// </summary>
        public void UpdateStatusAcrDoorCos(StatusCacheKey key, short accessPointStatus, short doorStatus)
        {
            var report = _mapNodeToReport[key];
            var acrReport = (SCPReplySrAcr)report;

            acrReport.AccessPointStatus = accessPointStatus;
            acrReport.DoorStatus = doorStatus;
        }

        public void UpdateStatusAcrMode(StatusCacheKey key, short mode)
        {
            var report = _mapNodeToReport[key];
            var acrReport = (SCPReplySrAcr)report;

            acrReport.Mode = mode;
        }

        /// <summary>
        /// The board methods below each write one field of an SCPReplySIOStatusReport and leave the
        /// others as they were.
        /// </summary>
        public void UpdateStatusIoBoardPowerMonitor(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var sIoReport = (SCPReplySIOStatusReport)report;

            sIoReport.PowerMonitorStatus = cosStatus;
        }

        public void UpdateStatusIoBoardCabinetTamper(StatusCacheKey key, short cosStatus)
        {
            var report = _mapNodeToReport[key];
            var sIoReport = (SCPReplySIOStatusReport)report;

            sIoReport.CabinetTamperStatus = cosStatus;
        }

        /// <summary>
        /// transCode becomes CommStatus, and the rest of the board identity and firmware data is
        /// copied from ioCommunication. Whatever value this stores is later overwritten by
        /// UpdateIoBoardCacheForOfflineController.
        /// </summary>
        public void UpdateStatusIoBoardCommunication(StatusCacheKey key, TypeSIOComm ioCommunication, short transCode)
        {
            var report = _mapNodeToReport[key];
            var sIoReport = (SCPReplySIOStatusReport)report;

            sIoReport.CommStatus = transCode;
            sIoReport.Revision = ioCommunication.Revision;
            sIoReport.SerialNumber = ioCommunication.SioCommSerialNumber;
            sIoReport.SIOModel = ioCommunication.Model;
            sIoReport.ExtendedInfoValid = ioCommunication.ExtendedInfoValid;
            sIoReport.HardwareId = ioCommunication.HardwareId;
            sIoReport.HardwareRevision = ioCommunication.HardwareRevision;
            sIoReport.ProductId = ioCommunication.ProductId;
            sIoReport.ProductVersion = ioCommunication.ProductVersion;
            sIoReport.FirmwareBoot = ioCommunication.FirmwareBoot;
            sIoReport.FirmwareLoader = ioCommunication.FirmwareLoader;
            sIoReport.FirmwareApplication = ioCommunication.FirmwareAppCode;
            sIoReport.OemCode = ioCommunication.OemCode;
            sIoReport.EncConfig = ioCommunication.EncConfig;
            sIoReport.EncKeyStatus = ioCommunication.EncKeyStatus;
        }

        /// <summary>
        /// Only MaskCount changes; no other monitor point group field is touched.
        /// </summary>
        public void UpdateStatusMpgArmed(StatusCacheKey key, short maskCount)
        {
            var report = _mapNodeToReport[key];
            var mpgReport = (SCPReplySrMonitorPointGroup)report;

            mpgReport.MaskCount = maskCount;
        }


        /// <summary>
        /// Filters on the key fields, not on the report's contents, and ToList gives a List so
        /// ForEach can run over a snapshot. Returns an empty list if the controller has no door
        /// entries.
        /// </summary>
        public List<SCPReplyStatusReportBase> UpdateDoorCacheForOfflineController(short controllerId)
        {
            var reports = new List<SCPReplyStatusReportBase>();
            var replies = _mapNodeToReport.Where(pair => pair.Key.ControllerId == controllerId && 
                                                         pair.Key.ReportType == StatusReportType.Door).ToList();
            replies.ForEach(pair =>
            {
                // Null values and values of other types are skipped, so they are not in the
                // returned list.
                if (pair.Value != null && pair.Value is SCPReplySrAcr)
                {
                    var acrReport = (SCPReplySrAcr)pair.Value;
                    // The OR sets the offline bit and keeps every other bit. Calling twice gives
                    // the same result, and clearing the flag needs a later report or update.
                    // Example: DoorStatus 0x0001 with an offline bit of 0x0100 becomes 0x0101.
                    acrReport.DoorStatus |= Convert.ToInt16(ChangeStatuses.Offline);
                    // The returned objects are the cached instances, so later changes by the
                    // caller change the cache too.
                    reports.Add(acrReport);
                }
            });

            return reports;
        }

        /// <summary>
        /// Marks every entry in each report's status list, not only one database id as
        /// UpdateStatusMonitorPointCos does.
        /// </summary>
        public List<SCPReplyStatusReportBase> UpdateMonitorPointCacheForOfflineController(short controllerId)
        {
            var reports = new List<SCPReplyStatusReportBase>();
            var replies = _mapNodeToReport.Where(pair => pair.Key.ControllerId == controllerId && 
                                                         pair.Key.ReportType == StatusReportType.MonitorPoint).ToList();
            replies.ForEach(pair =>
            {
                if (pair.Value != null && pair.Value is SCPReplySrMonitorPoint)
                {
                    var reply = (SCPReplySrMonitorPoint)pair.Value;
                    reply.StatusReturnList.ForEach(status =>
                                                       {
                                                           // Null entries in the list are skipped rather than
                                                           // throwing.
                                                           if (status != null)
                                                           {
                                                               status.Status |=
                                                                   Convert.ToInt16(ChangeStatuses.Offline);
                                                           }
                                                       });
                    reports.Add(reply);
                }
            });

            return reports;
        }

        /// <summary>
        /// Same flow as the monitor point version, but it selects ControlPoint keys and
        /// SCPReplySrControlPoint reports.
        /// </summary>
        public List<SCPReplyStatusReportBase> UpdateControlPointCacheForOfflineController(short controllerId)
        {
            var reports = new List<SCPReplyStatusReportBase>();
            var replies = _mapNodeToReport.Where(pair => pair.Key.ControllerId == controllerId && 
                                                         pair.Key.ReportType == StatusReportType.ControlPoint).ToList();
            replies.ForEach(pair =>
                                {
                                    if (pair.Value != null && pair.Value is SCPReplySrControlPoint)
                                    {
                                        var reply = (SCPReplySrControlPoint)pair.Value;
                                        reply.StatusReturnList.ForEach(status =>
                                                                           {
                                                                               if (status != null)
                                                                               {
                                                                                   status.Status |=
                                                                                       Convert.ToInt16(
                                                                                           ChangeStatuses.Offline);
                                                                               }
                                                                           });
                                        reports.Add(reply);
                                    }
                                });

            return reports;
        }

        /// <summary>
        /// Elevator entries are stored as SCPReplySrAcr, so the offline flag goes into DoorStatus
        /// just as it does for doors.
        /// </summary>
        public List<SCPReplyStatusReportBase> UpdateElevatorCacheForOfflineController(short controllerId)
        {
            var reports = new List<SCPReplyStatusReportBase>();
            var replies = _mapNodeToReport.Where(pair => pair.Key.ControllerId == controllerId && 
                                                         pair.Key.ReportType == StatusReportType.Elevator).ToList();
            replies.ForEach(pair =>
                                {
                                    if (pair.Value != null && pair.Value is SCPReplySrAcr)
                                    {
                                        var reply = (SCPReplySrAcr)pair.Value;
                                        reply.DoorStatus |= Convert.ToInt16(ChangeStatuses.Offline);
                                        reports.Add(reply);
                                    }
                                });

            return reports;
        }

        /// <summary>
        /// Unlike the other offline methods, this one replaces the status value rather than ORing
        /// in a flag.
        /// </summary>
        public List<SCPReplyStatusReportBase> UpdateIoBoardCacheForOfflineController(short controllerId)
        {
            var reports = new List<SCPReplyStatusReportBase>();
            var replies = _mapNodeToReport.Where(pair => pair.Key.ControllerId == controllerId && 
                                                         pair.Key.ReportType == StatusReportType.SioStatus).ToList();
            replies.ForEach(pair =>
            {
                if (pair.Value != null && pair.Value is SCPReplySIOStatusReport)
                {
                    var reply = (SCPReplySIOStatusReport)pair.Value;
                    // Assignment discards the CommStatus stored by
                    // UpdateStatusIoBoardCommunication; other fields such as the firmware data are
                    // kept.
                    reply.CommStatus = 2;
                    reports.Add(reply);
                }
            });

            return reports;
        }
        #endregion
    }
}
