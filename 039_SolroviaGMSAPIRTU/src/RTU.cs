using System;

using Solrovia.GMS_API;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.Web2GMS;

namespace Solrovia.GMS_API.RTU
{
    /// <summary>
    /// Remotable facade: every member forwards unchanged to the GMS_Gate singleton, so no argument
    /// is checked here and each result or exception comes straight from the gate. Deriving from
    /// MarshalByRefObject means remote callers hold a proxy and every call runs in this process, so
    /// the gate instance it reaches is the one living here, not a copy on the caller's side.
    /// </summary>
    public class RTU : MarshalByRefObject
    {
        /// <summary>
        /// Gets the state of a specific input point.
        /// </summary>
        /// <param name="Point">Defines the site and input index for the input point to retrieve the state for.</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public ePointState GetInputStatus(PointID Point, SourceOfAction soa)
        {
            // The soa argument is forwarded on every call, including reads, so status queries are
            // recorded against their source just as control actions are.
            return GMS_Gate.GetInstance().GetInputStatus(Point, soa);
        }

        /// <summary>
        /// Resets the state and the timers of a specific input point.
        /// </summary>
        /// <param name="Point">Defines the site and input index for the input point to reset.</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult ResetInput(PointID Point, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().ResetInput(Point, soa);
        }

        /// <summary>
        /// Deisolates an input point
        /// </summary>
        /// <param name="Point">Defines the site and input index for the input point to deisolate.</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult DeisolateInput(PointID Point, int Duration, SourceOfAction soa)
        {
            // Duration is passed as a raw int; the documented 0 - 7200 second range is not
            // enforced in this class, so negative or larger values reach the gate as sent.
            return GMS_Gate.GetInstance().DeisolateInput(Point, Duration, soa);
        }

        /// <summary>
        /// Isolates an input point.
        /// </summary>
        /// <param name="Point">Defines the site and input index for the input point to isolate.</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult IsolateInput(PointID Point, int Duration, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().IsolateInput(Point, Duration, soa);
        }

        /// <summary>
        /// Unsoaks an input point.
        /// </summary>
        /// <param name="Point">Defines the site and input index for the input point to unsoak.</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult UnSoakInput(PointID Point, SourceOfAction soa)
        {
            // Unlike its counterpart SoakInput, this takes no duration and forwards only the point
            // and source.
            return GMS_Gate.GetInstance().UnSoakInput( Point, soa );
        }

        /// <summary>
        /// Soaks an input point.
        /// </summary>
        /// <param name="Point">Defines the site and input index for the input point to soak.</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult SoakInput(PointID Point, int Duration, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().SoakInput(Point, Duration, soa);
        }

        /// <summary>
        /// Gets the state of a specific output point.
        /// </summary>
        /// <param name="Point">Defines the site and output index for the output point to retrieve the state for.</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public ePointState GetOutputStatus(PointID Point, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().GetOutputStatus(Point, soa);
        }

        /// <summary>
        /// Switches an output point ON for a specified duration.
        /// </summary>
        /// <param name="Point">Defines the site and output index for the output point to switch ON.</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult SetOutput(PointID Point, int Duration, SourceOfAction soa)
        {
            // Duration is forwarded unchecked, exactly as in the input methods; the stated range
            // of 0 - 7200 seconds is documented only.
            return GMS_Gate.GetInstance().SetOutput(Point, Duration, soa);
        }

        /// <summary>
        /// Switches an output point OFF for a specified duration.
        /// </summary>
        /// <param name="Point">Defines the site and output index for the output point to switch OFF.</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult ClearOutput(PointID Point, int Duration, SourceOfAction soa)
        {
            // Same pass-through as SetOutput; switching OFF also carries a duration that is not
            // range-checked here.
            return GMS_Gate.GetInstance().ClearOutput( Point, Duration, soa);
        }

        /// <summary>
        /// Sets the isolation OFF for a specific output.
        /// </summary>
        /// <param name="Point">Defines the site and output index for the output point to deisolate.</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult DeisolateOutput(PointID Point, SourceOfAction soa)
        {
            // Output isolation takes no duration, unlike input isolation, so the gate receives
            // only the point and source here.
            return GMS_Gate.GetInstance().DeisolateOutput(Point, soa);
        }

        /// <summary>
        /// Sets the isolation ON for a specific output.
        /// </summary>
        public eRTUOperationResult IsolateOutput(PointID Point, SourceOfAction soa)
        {
            // Same forwarding as DeisolateOutput; the point and soa reach the gate unchanged.
            return GMS_Gate.GetInstance().IsolateOutput(Point, soa);
        }

        /// <summary>
        /// Sets the access mode for a specific output (outputs associated with a reader)
        /// </summary>
        /// <param name="Point">Defines the site and output index (0 -3) for the output point to access reader</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult AccessReader(PointID Point, int Duration, SourceOfAction soa)
        {
            // The documented 0 - 3 output index is not checked here; any index in Point is
            // forwarded to the gate as given.
            return GMS_Gate.GetInstance().AccessReader(Point, Duration, soa);
        }

        /// <summary>
        /// Restores the mode for a specifc output (outputs associated with a reader)
        /// </summary>
        /// <param name="Point">Defines the site and output index (0 -3) for the output point to restore</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult RestoreReader(PointID Point, int Duration, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().RestoreReader(Point, Duration, soa);
        }

        /// <summary>
        /// Locks the reader mode for a specifc output (outputs associated with a reader)
        /// </summary>
        /// <param name="Point">Defines the site and output index (0 -3) for the output point to lock</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult LockReader(PointID Point, int Duration, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().LockReader(Point, Duration, soa);
        }

        /// <summary>
        /// Unlocks the reader mode for a specifc output (outputs associated with a reader)
        /// </summary>
        /// <param name="Point">Defines the site and output index (0 -3) for the output point to unlock</param>
        /// <param name="Duration">The value is in seconds. Valid are values 0 - 7200 (0 - 2 hours).</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult UnlockReader(PointID Point, int Duration, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().UnlockReader(Point, Duration, soa);
        }

        /// <summary>
        /// Gets the current reader state which is 4 bits in the point status and a DateTime.
        /// </summary>
        /// <param name="Point">Defines the site and index for the reader</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public PointStatus GetReaderStatus(PointID Point, SourceOfAction soa)
        {
            // Returns the full PointStatus rather than an ePointState, because the reader state is
            // carried as 4 bits of the status together with a DateTime.
            return GMS_Gate.GetInstance().GetReaderStatus(Point, soa);
        }

        /// <summary>
        /// Sends a generic command to an RTU.
        /// </summary>
        /// <param name="siteID">The Id for the site for sending the command to.</param>
        /// <param name="functionCode">The function code for the command.</param>
        /// <param name="commandData">A sequence of command bytes to ammend.</param>
        /// <param name="soa">The source of this call and potentialy the only way to identify the caller.</param>
        public eRTUOperationResult IssueCommand(int siteID, byte functionCode, byte[] commandData, SourceOfAction soa)
        {
            // Site, function code and bytes pass through untouched, so a null or empty commandData
            // and any code outside what the site understands reach the gate exactly as sent.
            // Nothing in this class limits which sites or function codes a caller may use.
            return GMS_Gate.GetInstance().IssueCommand(siteID, functionCode, commandData, soa);
        }
    }// end RTU class
}// end namespace Solrovia.GMS_API.RTU
