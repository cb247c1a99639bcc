/*
 * Wraps an inner RTU object so that API clients can read point states and send input, output,
 * reader and raw commands to RTUs on behalf of one operator. Each command method runs the same
 * three gates in a fixed order: a licence check that throws, an operator privilege check, and a
 * site-visibility check on the target RTU number. The first gate that fails ends the call with a
 * result code. Only when all three pass is the request forwarded to the inner object, together
 * with the source of action fixed at construction. The status readers skip the gates and forward
 * directly, and overloads without a duration forward 0 wherever the inner call takes a duration.
 */
using System;
using Solrovia.GMS_API.Database.RTU;
using Solrovia.GMS_API.Controller;
using Solrovia.GMS_API.RTU;
using Solrovia.GMS_API.Data.Exceptions;
using Solrovia.GMS_API.Database.APIClient;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.Data.APIClient;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.Data.Controller;
using Solrovia.GMS_API.Conversions;

namespace Solrovia.GMS_API.APIClient
{
    /// <summary>
    /// This class provides RTU manipulation methods
    /// <example>
    /// Here is an example of the APIClientContext.RTU class usage:
    /// <code>
    /// APIClientContext ctx = new APIClientContext();
    /// ctx.RTU.SetOutput(new PointID(1, ePointType.RelayOut, 1));
    /// </code>
    /// </example>
    /// </summary>
    public class RTU
    {
        /// <summary>
        /// Set once in the constructor and passed unchanged as the last argument of every call to
        /// the inner RTU object, so every action from one instance carries the same source.
        /// </summary>
        SourceOfAction m_sourceOfAction;
        /// <summary>
        /// The operator whose privileges and site visibility gate every command method; it is read
        /// on each command call and never replaced after construction.
        /// </summary>
        Solrovia.GMS_API.Operators.GMSOperator m_operator;

        #region ------------- Private/Internal Methods --------------

        /// <summary>
        /// Internal, so only code in the same assembly can create instances; both arguments are
        /// stored as given, with no validation.
        /// </summary>
        internal RTU(Solrovia.GMS_API.Operators.GMSOperator GmsOperator, SourceOfAction sourceOfAction)
        {
            m_operator = GmsOperator;
            m_sourceOfAction = sourceOfAction;
        }

        #endregion

        #region ------------- Public Methods ------------------

        /// <summary>
        /// The inner object that does the actual work; each wrapper gets its own, created by the
        /// field initialiser before the constructor body runs.
        /// </summary>
        private Solrovia.GMS_API.RTU.RTU m_rtu = new Solrovia.GMS_API.RTU.RTU();
        /// <summary>
        /// No licence, privilege or site-visibility check runs here, unlike the command methods;
        /// the point goes straight to the inner object with the stored source.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.ePointState GetInputStatus(PointID Point)
        {
            return m_rtu.GetInputStatus(Point, m_sourceOfAction);
        }

        // checks for invalid license
        // to reset input first double checks licence is valid
        // also checks operator for execute rtu rights
        // then checks site is visible
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult ResetInput(PointID Point)
        {
            // The licence is checked again on every call rather than cached, and a failure throws
            // a plain Exception instead of returning a result code, so callers have to handle it
            // separately from PERMISSION_DENIED and OPERATOR_CANNOT_SEE_RTU.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            // Privilege is tested before visibility, so an operator who lacks the right and also
            // cannot see the site gets PERMISSION_DENIED, not OPERATOR_CANNOT_SEE_RTU.
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
            {
                // Visibility is judged by Point.RtuNo alone, so the other parts of the point id
                // play no role in this gate.
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            }
            else
                return m_rtu.ResetInput(Point, m_sourceOfAction);
        }

        // isolate input overloads
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult DeisolateInput(PointID Point)
        {
            // This one-argument overload forwards a duration of 0, so DeisolateInput(p) and
            // DeisolateInput(p, 0) reach the inner call with identical arguments.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
            {
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            }
            else
                return m_rtu.DeisolateInput(Point, 0, m_sourceOfAction);
        }
        /// <summary>
        /// Same gate order as the other commands; like the deisolate overload above, it forwards 0
        /// as the duration.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult IsolateInput(PointID Point)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.IsolateInput(Point, 0, m_sourceOfAction);
        }
        /// <summary>
        /// Duration is passed through unchanged, with no range check in this class, so zero or
        /// negative values reach the inner call exactly as given.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult DeisolateInput(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.DeisolateInput(Point, Duration, m_sourceOfAction);
        }
        /// <summary>
        /// Duration reaches the inner IsolateInput untouched; with Duration 0 this behaves exactly
        /// like the one-argument overload.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult IsolateInput(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.IsolateInput(Point, Duration, m_sourceOfAction);
        }

        // soak and un soak input

        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult UnSoakInput(PointID Point)
        {
            // Unlike SoakInput, the inner UnSoakInput takes no duration, so this method has only
            // the one overload.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.UnSoakInput(Point, m_sourceOfAction);
        }
        /// <summary>
        /// Forwards 0 as the duration, which makes SoakInput(p) equivalent to SoakInput(p, 0).
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult SoakInput(PointID Point)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.SoakInput(Point, 0, m_sourceOfAction);
        }
        /// <summary>
        /// The caller's Duration goes to the inner call as is; any validation of its range can
        /// happen only past this wrapper.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult SoakInput(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.SoakInput(Point, Duration, m_sourceOfAction);
        }
        /// <summary>
        /// Like GetInputStatus, this read runs no licence, privilege or visibility gate and returns
        /// the inner object's ePointState directly.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.ePointState GetOutputStatus(PointID Point)
        {
            return m_rtu.GetOutputStatus(Point, m_sourceOfAction);
        }

        // disolate output

        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult DeisolateOutput(PointID Point)
        {
            // The inner DeisolateOutput takes only the point and source, so output isolation has
            // no duration overloads, unlike input isolation.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.DeisolateOutput(Point, m_sourceOfAction);
        }

        // isolate output

        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult IsolateOutput(PointID Point)
        {
            // Gated the same way as DeisolateOutput; a refused call returns before the inner
            // object is touched.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.IsolateOutput(Point, m_sourceOfAction);
        }

        // sets output

        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult SetOutput(PointID Point)
        {
            // This overload forwards a duration of 0, so SetOutput(p) and SetOutput(p, 0) produce
            // the same inner call once the gates pass.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.SetOutput(Point, 0, m_sourceOfAction);
        }

        // clears output

        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult ClearOutput(PointID Point)
        {
            // Forwards 0 as the duration; the gates run in the same order as in SetOutput, so a
            // licence failure throws before privileges are looked at.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");

            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.ClearOutput(Point, 0, m_sourceOfAction);
        }

        /// <summary>
        /// Duration is forwarded unchanged after the gates pass; no bounds are applied in this
        /// class.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult SetOutput(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.SetOutput(Point, Duration, m_sourceOfAction);
        }
        /// <summary>
        /// Mirrors the duration overload of SetOutput; a call with Duration 0 matches
        /// ClearOutput(Point).
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult ClearOutput(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.ClearOutput(Point, Duration, m_sourceOfAction);
        }

        // access reader
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult AccessReader(PointID Point)
        {
            // This reader overload forwards a duration of 0 after the usual gates; the reader is
            // addressed by a PointID, so visibility again comes from its RtuNo.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.AccessReader(Point, 0, m_sourceOfAction);
        }
        /// <summary>
        /// Duration is forwarded to the inner AccessReader unchanged.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult AccessReader(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.AccessReader(Point, Duration, m_sourceOfAction);
        }
        /// <summary>
        /// Forwards 0 as the duration, making RestoreReader(p) and RestoreReader(p, 0) equivalent
        /// at the inner call.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult RestoreReader(PointID Point)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.RestoreReader(Point, 0, m_sourceOfAction);
        }
        /// <summary>
        /// Duration reaches the inner RestoreReader as given, after the same three gates.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult RestoreReader(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.RestoreReader(Point, Duration, m_sourceOfAction);
        }

        // lock and unlock read
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult LockReader(PointID Point)
        {
            // Forwards 0 as the duration after the licence, privilege and visibility gates.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.LockReader(Point, 0, m_sourceOfAction);
        }
        /// <summary>
        /// Duration is passed through without checks; LockReader(p, 0) and LockReader(p) produce
        /// identical inner calls.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult LockReader(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.LockReader(Point, Duration, m_sourceOfAction);
        }
        /// <summary>
        /// Forwards 0 as the duration; a refused call returns a result code and leaves the reader
        /// untouched.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult UnlockReader(PointID Point)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.UnlockReader(Point, 0, m_sourceOfAction);
        }
        /// <summary>
        /// Duration goes straight to the inner UnlockReader once all three gates pass.
        /// </summary>
        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult UnlockReader(PointID Point, int Duration)
        {
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(Point.RtuNo))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.UnlockReader(Point, Duration, m_sourceOfAction);
        }
       
        // get reader status, returned as a point status

        public Solrovia.GMS_API.Data.OperationResults.PointStatus GetReaderStatus(PointID Point)
        {
            // Unlike the other status reads, this one returns a PointStatus rather than an
            // ePointState; as with them, no licence, privilege or visibility gate runs here.
            return m_rtu.GetReaderStatus(Point, m_sourceOfAction);
        }

        // issuing commands

        public Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult IssueCommand(int siteID, byte functionCode, byte[] commandData)
        {
            // The visibility gate here uses the plain siteID instead of a PointID's RtuNo;
            // functionCode and commandData are forwarded untouched, with no null or length checks
            // in this class.
            if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
                throw new Exception("APIClientContext: expired or invalid GMS license");
            if (!m_operator.OperatorPrivileges.CanExecControllerCommands())
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.PERMISSION_DENIED;
            else if (!m_operator.PartInfo.CanSeeSite(siteID))
                return Solrovia.GMS_API.Data.OperationResults.eRTUOperationResult.OPERATOR_CANNOT_SEE_RTU;
            else
                return m_rtu.IssueCommand(siteID, functionCode, commandData, m_sourceOfAction);
        }
        #endregion
    }
}
