/*
 * Decodes a change-of-state reply holding current and previous status bytes. It rewrites the
 * transaction code for controller-local sources, binds the statuses to a command whose text is
 * ID_TransCOSCreate, and filters global triggers against the status transition. For a local
 * controller source with a nonzero source number, the constructor queries the system database for
 * the panel's controller type, so building one instance can reach the database.
 * EvaluateTriggerConditions filters only when InitialTransCode is 3. For any other code it returns
 * the caller's list unchanged.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

using TelmeVan.Access.SCP.Protocol;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

using static System.Environment;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
	[Serializable()]
	public class TypeCoS : SCPReplyTransaction
	{
		#region Data Members

        private byte m_bNewStatus;
		private byte m_bPrevStatus;

        private const int INDEX_TRANSACTION_ARG = 16;
		/// <summary>
		/// The current status is byte 16 and the previous status is byte 17.
		/// </summary>
		private const int INDEX_CUR_STATUS = INDEX_TRANSACTION_ARG;
		private const int INDEX_PREV_STATUS = INDEX_CUR_STATUS + 1;

		#endregion

		#region Properties

        public byte CurrentStatus
		{
			get
			{
				return m_bNewStatus;
			}
			set
			{
                m_bNewStatus = value;
            }
        }

        public byte PreviousStatus
		{
			get
			{
                return m_bPrevStatus;
			}
			set
			{
                m_bPrevStatus = value;
            }
        }

        public override string Description
        {
            get
            {
                return $"{base.Description}{NewLine}\tCurrent Status:{CurrentStatus}\tPrior Status:{PreviousStatus}";
            }
        }


        #endregion

        public TypeCoS() : this(-1, new Byte[120])
        {

        }

        [System.ComponentModel.Localizable(false)]
        public TypeCoS(Int16 Panel, Byte[] baRawData) : base(Panel, baRawData)
		{
			try
			{
				this.CurrentStatus = baRawData[INDEX_CUR_STATUS];
				this.PreviousStatus = baRawData[INDEX_PREV_STATUS];

                // Only tranSrcScpLcl sources get a rewritten TransCode; other source types keep
                // their TransCode unchanged here.
                if (this.SourceType == MercurySCPTransSrcType.tranSrcScpLcl)
				{
				    this.TransCode = this.UpdateTransCodeForControllerChangeOfState();
				}
			}
			catch(Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}

        /// <summary>
        /// Maps the source number, controller type and current status to a transaction code. Source
        /// 0 gives 0x8 for status 0 and 0x9 otherwise. On other sources, the listed controller
        /// types give 0xC–0xF for statuses 0–3, and all remaining types give 0xA for status 0 and
        /// 0xB otherwise. Example: source 2 on an LP1502 with status 1 yields 0xD.
        /// </summary>
        private short UpdateTransCodeForControllerChangeOfState()
	    {
	        short UpdatedCode = 0;
            if (this.SourceNum == 0)
            {
                UpdatedCode = (Convert.ToInt32(this.CurrentStatus) == 0) ? (short) 0x8 : (short) 0x9;
            }
            else
            {
                // This starting value is always replaced by the query result below.
                ScpType panelScpType = ScpType.SCP_2;

                // The data context is disposed as soon as the single lookup finishes.
                using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Looks up the SCP row whose SCP_ID equals PanelNumber. When no row matches,
                    // FirstOrDefault yields 0, and that 0 is cast to ScpType before the switch.
                    panelScpType = (ScpType)db.SCPs.Where(controllers => controllers.SCP_ID == this.PanelNumber)
                        .Select(controllers => controllers.SCPType_ID.Value).FirstOrDefault();
                }

                switch (panelScpType)
                {
                        case ScpType.MSICS:
                        case ScpType.EP1501:
                        case ScpType.LP1501:
                        case ScpType.EP1502:
                        case ScpType.LP1502:
                        case ScpType.EP2500:
                        case ScpType.LP2500:
                        case ScpType.LP4502:
                        // Statuses above 3 match none of these branches, so UpdatedCode stays 0.
                        if (Convert.ToInt32(this.CurrentStatus) == 0)
                        {
                            UpdatedCode = (short)0xC;
                        }
                        else if (Convert.ToInt32(this.CurrentStatus) == 1)
                        {
                            UpdatedCode = (short)0xD;
                        }
                        else if (Convert.ToInt32(this.CurrentStatus) == 2)
                        {
                            UpdatedCode = (short)0xE;
                        }
                        else if (Convert.ToInt32(this.CurrentStatus) == 3)
                        {
                            UpdatedCode = (short)0xF;
                        }
                        break;
                    default:
                        // Any controller type not listed above uses the two-code scheme: 0xA for
                        // status 0, 0xB for anything else.
                        UpdatedCode = (Convert.ToInt32(this.CurrentStatus) == 0) ? (short)0xA : (short)0xB;
                        break;
                }
            }

	        return UpdatedCode;
	    }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // Create the SQL command object.
            var command = new SqlCommand("ID_TransCOSCreate", connection);
            // Create the first SQL parameter.
            var param = new SqlParameter("@InitialTransCode", SqlDbType.SmallInt);
            // Passes InitialTransCode, not the TransCode that the constructor may have rewritten.
            SqlParamHelper.SetInt(param, InitialTransCode);
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@Status", SqlDbType.SmallInt);
            // The byte statuses are widened through SetInt into SmallInt parameters.
            SqlParamHelper.SetInt(param, CurrentStatus);
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@Old_Status", SqlDbType.SmallInt);
            SqlParamHelper.SetInt(param, PreviousStatus);
            command.Parameters.Add(param);

            return command;
        }

	    /// <summary>
	    /// Returns the subset of triggerList whose Argument1 condition matches this status
	    /// transition. This applies only when InitialTransCode is 3; otherwise the same list
	    /// instance comes back unfiltered.
	    /// </summary>
	    public override List<GlobalTrigger> EvaluateTriggerConditions(List<GlobalTrigger> triggerList)
        {
            var filteredList = new List<GlobalTrigger>();

	        if (this.InitialTransCode == 3)
	        {
	            var currentStatus = this.CurrentStatus;
	            var prevStatus = this.PreviousStatus;

                // ANDing with the SupervisoryFault value keeps only its bits. Each flag below is
                // true only when the kept bits equal one ChangeStatuses value exactly, so two
                // different values cannot both match.
                var current = Convert.ToInt32(ChangeStatuses.SupervisoryFault) & currentStatus;

	            var active = Convert.ToInt32(ChangeStatuses.Active) == current;

                var inactive = Convert.ToInt32(ChangeStatuses.Inactive) == current;

                var groundFault = Convert.ToInt32(ChangeStatuses.GroundFault) == current;
                var shortCircuit = Convert.ToInt32(ChangeStatuses.Short) == current;
                var openCircuit = Convert.ToInt32(ChangeStatuses.OpenCircuit) == current;
                var foreignVoltage = Convert.ToInt32(ChangeStatuses.ForeignVoltage) == current;
                var nonSettlingError = Convert.ToInt32(ChangeStatuses.NonSettlingError) == current;
                var supervisoryFault = Convert.ToInt32(ChangeStatuses.SupervisoryFault) == current;
                // Unlike the flags above, mask is tested against the full status byte and is true
                // only when every Mask bit is set.
                var mask = (Convert.ToInt32(ChangeStatuses.Mask) == (Convert.ToInt32(ChangeStatuses.Mask) & currentStatus));

                // The previous status is reduced the same way, giving the matching prev flags.
                var previous = Convert.ToInt32(ChangeStatuses.SupervisoryFault) & prevStatus;
                var prevActive = Convert.ToInt32(ChangeStatuses.Active) == previous;
                var prevInactive = Convert.ToInt32(ChangeStatuses.Inactive) == previous;
                var prevGroundFault = Convert.ToInt32(ChangeStatuses.GroundFault) == previous;
                var prevShortCircuit = Convert.ToInt32(ChangeStatuses.Short)== previous;
                var prevOpenCircuit = Convert.ToInt32(ChangeStatuses.OpenCircuit) == previous;
                var prevForeignVoltage = Convert.ToInt32(ChangeStatuses.ForeignVoltage) == previous;
                var prevNonSettlingError = Convert.ToInt32(ChangeStatuses.NonSettlingError) == previous;
                var prevSupervisoryFault = Convert.ToInt32(ChangeStatuses.SupervisoryFault) == previous;

                // True when the current kept bits equal any one of the fault values rather than
                // Active or Inactive.
                var nonFaultsSet = (groundFault || shortCircuit || openCircuit || foreignVoltage || nonSettlingError || supervisoryFault);
                var prevNonFaultsSet = (prevGroundFault || prevShortCircuit || prevOpenCircuit || prevForeignVoltage || prevNonSettlingError || prevSupervisoryFault);

                //triggers on the various conditions that begin with COS on the trigger setup screen.
                foreach (var globalTrigger in triggerList)
                {
                    // Triggers without Argument1 are never added to the filtered list.
                    if(!globalTrigger.Argument1.HasValue)
                        continue;

                    // Values other than 1–5 add nothing. Because of the else-if chain, each
                    // trigger is added at most once per call.
                    var argument = globalTrigger.Argument1.Value;

                    // 1 = Input Becomes Inactive
                    if (argument == 1 && ((prevActive || prevNonFaultsSet) && inactive))
                    {
                        // Example: previous Active and current Inactive adds the trigger. Previous
                        // GroundFault and current Inactive also adds it.
                        filteredList.Add(globalTrigger);
                    }
                    // 2 = Input Fault Settled And Masked
                    else if (argument == 2 && (prevNonFaultsSet && active && mask))
                    {
                        // This needs a fault before, Active now, and all Mask bits set in the
                        // current byte.
                        filteredList.Add(globalTrigger);
                    }
                    else if (argument == 3)
                    { // 3 = Input Normal Except Fault Not Masked
                        // && binds tighter than ||. The trigger matches either a clean
                        // Active-to-Inactive change with no fault now, or a clean previous Active
                        // that is Active now with Mask set.
                        if ((prevActive && !prevNonFaultsSet) && inactive && !nonFaultsSet ||
                            (active && mask && (prevActive && !prevNonFaultsSet)))
                        {
                            filteredList.Add(globalTrigger);
                        }
                    }
                    // 4 = Masked Input Faults
                    else if (argument == 4 && (prevNonFaultsSet && !nonFaultsSet && !mask))
                    {
                        // This needs a fault before, no fault now, and the Mask bits not all set.
                        filteredList.Add(globalTrigger);
                    }
                    // 5 = Input Fault Settles and isn't Masked
                    else if (argument == 5 && (prevNonFaultsSet || prevActive))
                    {
                        // A settled fault matches the same way as condition 4.
                        if (prevNonFaultsSet && !nonFaultsSet && !mask)
                        {
                            filteredList.Add(globalTrigger);
                        }
                        else if (prevActive && (!active || mask))
                        {
                            // Alternatively, a previous Active matches when the input is no longer
                            // Active or Mask is fully set.
                            filteredList.Add(globalTrigger);
                        }
                    }
                }
	            // This is a new list and can be empty when no trigger matches.
	            return filteredList;
	        }

        // This returns the caller's own list instance, not a copy.
        return triggerList;
	    }
    } // TypeCoS
} // namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
