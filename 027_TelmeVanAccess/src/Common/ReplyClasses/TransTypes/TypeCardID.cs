/*
 * Decodes a card ID reply into a format number, a card number and a floor number, with the
 * card-number width chosen by transaction type. It binds the three values to a command whose text
 * is ID_TransCardIDCreate. It also holds a wait handle, an access system interface and a
 * trigger-mode flag used by a hardware-status handler. That handler detaches itself, records
 * whether bit 0x2000 is set in AcrFlags, and signals the wait handle. The two helper objects are
 * marked NonSerialized and rebuilt lazily by private properties, so a deserialized instance can
 * still use them.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Threading;

using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Access.Eventing.HardwareStatusing;
using static System.Environment;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
	[Serializable()]
	public class TypeCardID : SCPReplyTransaction
	{
        /// <summary>
        /// The field is not serialized, so it is null after deserialization. StatusReplyWait then
        /// recreates it in the unsignaled state.
        /// </summary>
        [NonSerialized]
        private ManualResetEvent _statusReplyWait= new ManualResetEvent(false);
        /// <summary>
        /// Like the wait handle, this field is skipped by serialization and recreated on first use
        /// through Asi.
        /// </summary>
        [NonSerialized]
        private AccessSystemInterface _asi = new AccessSystemInterface();

		private Int16 _formatNumber;
		private Int64 _cardNumber;
		private Int16 _floorNumber;
        /// <summary>
        /// This is written only by the status handler; true means bit 0x2000 was set in the last
        /// AcrFlags seen.
        /// </summary>
        private Boolean _acrTriggerModeSet;

		#region Constants

		/// <summary>
        /// Index that shows where the 16 bit format number begins in
        ///the reply received from the panel.
		/// </summary>
        private const int INDEX_TRANSACTION_ARG = 16;
        /// <summary>
        /// The offsets are: format 16, card number 20 (16 + 4) and floor 24 for the 32-bit layout.
        /// The 64-bit and double layouts move the floor to 28.
        /// </summary>
        private const int INDEX_FORMAT_NUMBER = INDEX_TRANSACTION_ARG;
        private const int INDEX_CARD_NUMBER = INDEX_FORMAT_NUMBER + sizeof(Int32);
        private const int INDEX_FLOOR_NUMBER = INDEX_CARD_NUMBER + sizeof(Int32);

        private const int OFFSET_CARDFULL_4BYTES = 0;
        private const int OFFSET_CARDFULL_8BYTES = 4;

		#endregion Constants

		#region Properties

		/// <summary>
        /// Gets or sets the Card Full Format Number for this event.
		/// </summary>
        /// <seealso cref="SCPReplyTransaction.TransArg"/>
        /// <seealso cref="Description"/>
        public Int16 FormatNumber
		{
			get
			{
                return _formatNumber;
			}
			set
			{
                _formatNumber = value;
            }
        }

        /// <summary>
		/// 32 or 64 bit Card Number, based on the panel's hardware type.
		/// </summary>
		/// <seealso cref="SCPReplyTransaction.TransArg"/>
		/// <seealso cref="Description"/>
		public Int64 CardNumber
		{
			get
			{
				return _cardNumber;
			}
			set
			{
				_cardNumber = value;
			}
		}

		/// <summary>
		/// 16 bit Floor Level of the card
		/// </summary>
		/// <seealso cref="SCPReplyTransaction.TransArg"/>
		/// <seealso cref="Description"/>
		public Int16 FloorNumber
		{
			get
			{
				return _floorNumber;
			}
			set
			{
				_floorNumber = value;
			}
		}

		/// <see cref="SCPReplyTransaction.Description" />
		public override string Description
		{
			get
			{
                return
                    $"{base.Description}{NewLine}\tFormat #:{FormatNumber}\tCard #:{CardNumber}\tFloor #{FloorNumber}";
			}
		}

        /// <summary>
        /// Decodes 120 zero bytes for panel -1 as a 32-bit card ID.
        /// </summary>
        public TypeCardID():this(-1, MercurySCPTransType.tranTypeCardID, new Byte[120])
        { }

        /// <summary>
        /// Field initializers do not run when a serialized instance is restored, so null here means
        /// "restored" and a fresh unsignaled event is created.
        /// </summary>
        private ManualResetEvent StatusReplyWait
        {
            get
            {
                if (_statusReplyWait == null)
                    _statusReplyWait = new ManualResetEvent(false);

                return _statusReplyWait;
            }
        }

        private AccessSystemInterface Asi
        {
            get
            {
                if (_asi == null)
                    _asi = new AccessSystemInterface();
                return _asi;
            }
        }

		#endregion Properties
        /// <summary>
        /// Construct a card ID reply transaction.
        /// </summary>
        /// <param name="Panel">Panel Number</param>
        /// <param name="IDType">ID Type</param>
        /// <param name="baRawData">Raw Data</param>
        /// <seealso cref="SCPReplyTransaction.PanelNumber"/>
        /// <seealso cref="MercurySCPTransType"/>
        [System.ComponentModel.Localizable(false)]
        public TypeCardID(Int16 Panel, MercurySCPTransType IDType, Byte[] baRawData) : base(Panel, baRawData)
		{
			try
			{
				int offset = 0;
				// The format number is read as 16 bits from bytes 16–17; bytes 18–19 are not read.
				FormatNumber = BitConverter.ToInt16(baRawData, INDEX_FORMAT_NUMBER);

  				switch(IDType)
				{
                    case MercurySCPTransType.tranTypeCardID:
                        // The unsigned 32-bit read is widened to Int64, so card numbers up to
                        // 4294967295 stay positive.
                        CardNumber = BitConverter.ToUInt32(baRawData, INDEX_CARD_NUMBER);
						offset = INDEX_FLOOR_NUMBER;
						break;
                    case MercurySCPTransType.tranTypeDblCardID:
						// The double at bytes 20–27 is rounded half to even. NaN or values outside
						// the Int64 range throw OverflowException, which is traced and rethrown
						// below.
						CardNumber = Convert.ToInt64(BitConverter.ToDouble(baRawData, INDEX_CARD_NUMBER));
						// 32 - 4 = 28, the first byte after the 8-byte card number at 20–27.
						offset = 32 - 4;
						break;
                    case MercurySCPTransType.tranTypeI64CardID:
						CardNumber = BitConverter.ToInt64(baRawData, INDEX_CARD_NUMBER);
						offset = 32 - 4;
						break;
				}

				// The floor is read from whichever offset the switch chose: 24 or 28.
				FloorNumber = BitConverter.ToInt16(baRawData, offset);
				}
			catch(Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}

        /// <summary>
        /// Binds card number, floor number and format number in that order.
        /// </summary>
        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
			// Create the SQL command object.
			var command = new SqlCommand("ID_TransCardIDCreate", connection);

			// Create the first SQL parameter.
			var param = new SqlParameter("@Card_Number", SqlDbType.BigInt);
			SqlParamHelper.SetLong(param, CardNumber);
			command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@Floor_Number", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, FloorNumber);
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@Format_Number", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, FormatNumber);
            command.Parameters.Add(param);

            return command;
		}// CreateCommandWithParameters

        /// <summary>
        /// Handles a single hardware-status event and reports the result through _acrTriggerModeSet
        /// and StatusReplyWait.
        /// </summary>
        private void EventClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args,
            AccessHardwareStatusEvent statusEvent)
        {
            // Unsubscribing first makes each subscription fire the handler only once.
            Asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;
            // The cast requires the status reply to carry SCPReplySrAcr data. Any other type
            // throws InvalidCastException before StatusReplyWait is set.
            SCPReplySrAcr srAcr = (SCPReplySrAcr)statusEvent.Reply.ReplyData;
            // 8192 is 0x2000, bit 13. For example, AcrFlags 0x2001 sets the flag and 0x0001 clears
            // it.
            if ((srAcr.AcrFlags & 8192) == 8192)
            {
                _acrTriggerModeSet = true;
            }
            else
            {
                _acrTriggerModeSet = false;
            }

            // Set runs only after the flag is written, so anything waiting on StatusReplyWait is
            // released once _acrTriggerModeSet holds the new value.
            StatusReplyWait.Set();
        }
	}// TypeCardID
}
