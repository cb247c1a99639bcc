using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Text;
using TelmeVan.Premisys;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
	/// <summary>
	/// Class to hold User command information.
	/// </summary>
	[Serializable]
	public class TypeUserCmnd : SCPReplyTransaction
	{
		#region constants
		// Constants for marshalling
		private const Int16 USER_COMMAND_MULTIPLIER = 16;
		private const Int16 USER_COMMAND_MAX_DIGIT = 9;
		private const Int16 USER_COMMAND_PAD_TWO_DIGIT = 255;
		private const Int32 INDEX_TRANSACTION_ARG = 16;
		// Offset for count of the number of keys
		private const Int32 INDEX_KEYS_COUNT = 16;
		// Offset for the beginning of the key list
		private const Int32 INDEX_KEYS_VALUE = 18;
		// Always 16 keys per specifications (though only 8 are sent in this case)
		private const Int32 KEYS_VALUE_ARRAY_SIZE = 16;
		#endregion

		/// <summary>
		/// Number of keys actually keyed in by the user.
		/// </summary>
        private Int16 _numberOfKeys;

        /// <summary>
        /// Value of the keys keyed in by the user.
        /// </summary>
        private String _keysEntered;

		/// <summary>
		/// Property: KeysCount
		/// </summary>
		public Int16 KeysCount
		{
			get { return _numberOfKeys; }
			set { _numberOfKeys = value; }
		}

		/// <summary>
		/// Property: KeysEntered
		/// </summary>
        public String KeysEntered
		{
			get { return _keysEntered; }
            set { _keysEntered = value; }
		} // KeysEntered

		/// <summary>
		/// Returns a description of this transaction.
		/// </summary>
		public override string Description
		{
			get
			{
				return String.Format("{0}{1}\tKeys Count:{2} Keys Entered:{3}",
					base.Description, Environment.NewLine, KeysCount, KeysEntered);
			}
		}



		/// <summary>
		/// Default Constructor
		/// </summary>
		public TypeUserCmnd()
			: this(-1, new byte[104])
		{
		} // Default constructor

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="Panel">Panel</param>
		/// <param name="baRawData">Raw Data for transaction</param>
        [Localizable(false)]
        public TypeUserCmnd(Int16 Panel, Byte[] baRawData)
            : base(Panel, baRawData)
        {
            try
            {
                System.Text.ASCIIEncoding _ascii = new System.Text.ASCIIEncoding();
                // Reads a little-endian two-byte count at offset 16, the same offset as
                // INDEX_TRANSACTION_ARG, so the count is the first field of the transaction
                // argument area.
                KeysCount = BitConverter.ToInt16(baRawData, INDEX_KEYS_COUNT);
                KeysEntered = String.Empty;

                // Always takes 16 bytes from offset 18, whatever KeysCount says, so unused key
                // slots end up as characters in the string. The buffer must hold at least 34 bytes
                // or this throws.
                KeysEntered = _ascii.GetString(baRawData, INDEX_KEYS_VALUE, KEYS_VALUE_ARRAY_SIZE);
            }
            catch (Exception ex)
            {
                // Logs the failure and rethrows, so a short or malformed buffer still fails
                // construction.
                ex.WriteToTrace();
                throw;
            }
        } // TypeUserCmnd(Int16, Byte[])


        /// <summary>
        /// Creates a SQL command object for this transaction.
        /// </summary>
        /// <param name="connection">Sql connection to use for command.</param>
        /// <returns>SQL command object to submit transaction to database.</returns>
        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // Create command object
            SqlCommand cmd = new SqlCommand("ID_TransUserCmndCreate", connection);

            // Add the parameters
            SqlParameter param = new SqlParameter("@NumOfKeys", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.KeysCount);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Keys", System.Data.SqlDbType.NVarChar, KEYS_VALUE_ARRAY_SIZE);
            SqlParamHelper.SetString(param, this.KeysEntered);
            cmd.Parameters.Add(param);

            // Return command object to caller for execution
            return cmd;
        } // CreateCommandWithParameters

        /// <summary>
        /// Evaluates trigger conditions.
        /// </summary>
        /// <returns>List of indexes of triggers that this transaction meets for the link 
        /// beginning with this transaction.</returns>
        public override List<GlobalTrigger> EvaluateTriggerConditions(List<GlobalTrigger> triggerList)
        {
            // NOTE:  Each configured trigger argument holds up to two keys: the first key is the
            // value divided by 16 and the second key is the remainder (only when it is a digit 0-9).
            // An argument value of 255 means the argument is not used.

            List<GlobalTrigger> matches = new List<GlobalTrigger>();

            // Each trigger is checked on its own. A trigger is added to the result only when both
            // the key count and every entered key agree with its arguments.
            foreach (GlobalTrigger trigger in triggerList)
            {
                Int32 remainder = -1;
                String McKey = String.Empty;
                String McMatchValue = String.Empty;
                String SDKey = String.Empty;
                String SDMatchValue = String.Empty;
                String IHKey = String.Empty;
                String IHMatchValue = String.Empty;
                String BMKey = String.Empty;
                String BMMatchValue = String.Empty;

                // A missing argument counts as 255, the "unused" marker, so a null argument adds
                // no keys.
                Int16 FirstNumberArg = trigger.Argument1.GetValueOrDefault(USER_COMMAND_PAD_TWO_DIGIT);
                Int16 SecondNumberArg = trigger.Argument2.GetValueOrDefault(USER_COMMAND_PAD_TWO_DIGIT);
                Int16 ThirdNumberArg = trigger.Argument3.GetValueOrDefault(USER_COMMAND_PAD_TWO_DIGIT);
                Int16 FourthNumberArg = trigger.Argument4.GetValueOrDefault(USER_COMMAND_PAD_TWO_DIGIT);
                Int32 matchCount = 0;

                // Worked example: an argument of 0x25 (37) gives key "2" from 37 / 16 and match
                // value "5" from the remainder, which adds 2 to matchCount. An argument of 0x2F
                // (47) gives only key "2", because the remainder 15 is above 9.
                if (FirstNumberArg != USER_COMMAND_PAD_TWO_DIGIT)
                {
                    matchCount++;
                    // The quotient is not range checked, so an argument of 160 or more gives a
                    // two-character key that can never equal a single entered character.
                    McKey = Convert.ToString(Math.DivRem((Int32)FirstNumberArg, USER_COMMAND_MULTIPLIER, out remainder));
                    if (remainder <= USER_COMMAND_MAX_DIGIT )
                    {
                        matchCount++;
                        McMatchValue = remainder.ToString();
                    }
                }

                if (SecondNumberArg != USER_COMMAND_PAD_TWO_DIGIT)
                {
                    matchCount++;
                    SDKey = Convert.ToString(Math.DivRem((Int32)SecondNumberArg, USER_COMMAND_MULTIPLIER, out remainder));
                    if (remainder <= USER_COMMAND_MAX_DIGIT)
                    {
                        matchCount++;
                        SDMatchValue = remainder.ToString();
                    }
                }

                if (ThirdNumberArg != USER_COMMAND_PAD_TWO_DIGIT)
                {
                    matchCount++;
                    IHKey = Convert.ToString(Math.DivRem((Int32)ThirdNumberArg, USER_COMMAND_MULTIPLIER, out remainder));
                    if (remainder <= USER_COMMAND_MAX_DIGIT)
                    {
                        matchCount++;
                        IHMatchValue = remainder.ToString();
                    }
                }

                if (FourthNumberArg != USER_COMMAND_PAD_TWO_DIGIT)
                {
                    matchCount++;
                    BMKey = Convert.ToString(Math.DivRem((Int32)FourthNumberArg, USER_COMMAND_MULTIPLIER, out remainder));
                    if (remainder <= USER_COMMAND_MAX_DIGIT)
                    {
                        matchCount++;
                        BMMatchValue = remainder.ToString();
                    }
                }

                // The number of keys expected from the arguments must equal the count the panel
                // reported. When both are zero, the loop below never runs and the trigger matches.
                if (matchCount == this._numberOfKeys)
                {
                    // Key count matches, compare each key
                    Boolean match = true;

                    // Slots: 0-1 are the first argument's key and digit, 2-3 the second's,
                    // 4-5 the third's, 6-7 the fourth's. Position i maps to the i-th slot that
                    // holds a key, so empty slots do not leave a gap in the entered keys.
                    String[] slotKeys = { McKey, McMatchValue, SDKey, SDMatchValue, IHKey, IHMatchValue, BMKey, BMMatchValue };
                    List<Int32> usedSlots = new List<Int32>();
                    for (int s = 0; s < slotKeys.Length; s++)
                    {
                        if (slotKeys[s].Length > 0)
                        {
                            usedSlots.Add(s);
                        }
                    }
                    for (int i = 0; i < this._numberOfKeys && match; i++)
                    {
                        // Indexes the 16-character string read in the constructor. A key count
                        // above 16 would throw here, but the count must first equal matchCount,
                        // which is at most 8.
                        String value = this._keysEntered[i].ToString();
                        Int32 slot = usedSlots[i];
                        if (slot == 0 && value != McKey)
                        {
                            match = false;
                        }
                        else if (slot == 1 && value != McMatchValue)
                        {
                            match = false;
                        }
                        else if (slot == 2 && value != SDKey)
                        {
                            match = false;
                        }
                        else if (slot == 3 && value != SDMatchValue)
                        {
                            match = false;
                        }
                        else if (slot == 4 && value != IHKey)
                        {
                            match = false;
                        }
                        else if (slot == 5 && value != IHMatchValue)
                        {
                            match = false;
                        }
                        else if (slot == 6 && value != BMKey)
                        {
                            match = false;
                        }
                        else if (slot == 7 && value != BMMatchValue)
                        {
                            match = false;
                        }

                    } // for
                    if (match)
                    {
                        matches.Add(trigger);
                    }
                }

            } // foreach

            return matches;
        } // EvaluateTriggerConditions


	} // TypeUserCmnd
}
