/*
 * Decodes a full card-read reply into a format number, a facility code, a card number, an issue
 * code and a floor number. The layout after the card number depends on the transaction type. The
 * constructor picks the card-number width from the type and tracks a running offset for the
 * remaining fields. It stores every value in fields that the properties, Description and
 * CreateCommandWithParameters read back. The parameterless constructor decodes a zero-filled
 * 120-byte buffer as a plain card-full transaction, and all five statement parameters are filled
 * from those fields.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

using static System.Environment;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable()]
    public class TypeCardFull : SCPReplyTransaction
    {
        private Int16 _FormatNumber;
        private Int32 _FacilityCode;
        private Int64 _CardNumber;
        private Int32 _IssueCode;
        private Int16 _FloorNumber;

        #region Constants

        /// <summary>
        /// Index that shows where the 16 bit format number begins in
        ///the reply received from the panel.
        /// </summary>
        private const int INDEX_TRANSACTION_ARG = 16;
        /// <summary>
        /// The base offsets are: format 16, facility 20 (16 + 4), card number 24, issue code 28 and
        /// floor 30. The format number is read as 16 bits, so bytes 18–19 are not read.
        /// </summary>
        private const int INDEX_FORMAT_NUMBER = INDEX_TRANSACTION_ARG;
        private const int INDEX_FACILITY_CODE = INDEX_FORMAT_NUMBER + sizeof(Int32);
        private const int INDEX_CARD_NUMBER = INDEX_FACILITY_CODE + sizeof(Int32);
        private const int INDEX_ISSUE_CODE = INDEX_CARD_NUMBER + sizeof(Int32);
        private const int INDEX_FLOOR_NUMBER = INDEX_ISSUE_CODE + sizeof(Int16);

        private const int OFFSET_CARDFULL_4BYTES = 0;
        private const int OFFSET_CARDFULL_8BYTES = 4;

        private const int OFFSET_16BIT_ISSUE_CODE = 4;
        private const int OFFSET_32BIT_ISSUE_CODE = 6;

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
                return _FormatNumber;
            }
            set
            {
                _FormatNumber = value;
            }
        }

        /// <summary>
        /// 16 or 32 bit Facility Code of the card
        /// </summary>
        /// <seealso cref="SCPReplyTransaction.TransArg"/>
        /// <seealso cref="Description"/>
        public Int32 FacilityCode
        {
            get
            {
                return _FacilityCode;
            }
            set
            {
                _FacilityCode = value;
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
                return _CardNumber;
            }
            set
            {
                _CardNumber = value;
            }
        }

        /// <summary>
        /// 16 or 32 bit Issue Code of the card
        /// </summary>
        /// <seealso cref="SCPReplyTransaction.TransArg"/>
        /// <seealso cref="Description"/>
        public Int32 IssueCode
        {
            get
            {
                return _IssueCode;
            }
            set
            {
                _IssueCode = value;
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
                return _FloorNumber;
            }
            set
            {
                _FloorNumber = value;
            }
        }

        /// <see cref="SCPReplyTransaction.Description" />
        public override string Description
        {
            get
            {
                return base.Description + NewLine
                    + "\tFormat #:" + _FormatNumber.ToString()
                    + "\tFacility Code:" + _FacilityCode.ToString()
                    + "\tCard #:" + _CardNumber.ToString()
                    + "\tIssue Code:" + _IssueCode.ToString()
                    + "\tFloor #:" + _FloorNumber.ToString();
            }
        }

        #endregion Properties

        /// <summary>
        /// Decodes 120 zero bytes for panel -1 using the 32-bit card layout.
        /// </summary>
        public TypeCardFull():this(-1, MercurySCPTransType.tranTypeCardFull, new Byte[120])
        { }

        /// <summary>
        /// Construct a card full reply transaction.
        /// </summary>
        /// <param name="panel">Panel Number</param>
        /// <param name="fullType">Full Type</param>
        /// <param name="baRawData">Raw Data</param>
        /// <seealso cref="SCPReplyTransaction.PanelNumber"/>
        /// <seealso cref="MercurySCPTransType"/>
        [System.ComponentModel.Localizable(false)]
        public TypeCardFull(Int16 panel, MercurySCPTransType fullType, Byte[] baRawData) : base(panel, baRawData)
        {
            
            try
            {
                int currentOffset =0;
	            // The format number and the facility code below occupy the same bytes for every
	            // transaction type.
	            _FormatNumber = BitConverter.ToInt16(baRawData, INDEX_FORMAT_NUMBER);
				// The facility code is read as a signed 32-bit value from bytes 20–23.
				_FacilityCode = BitConverter.ToInt32(baRawData, INDEX_FACILITY_CODE);

	            switch (fullType)
	            {
                    // In the 32-bit layout the card number at bytes 24–27 is unsigned and widened
                    // to Int64. For example, bytes FF FF FF FF give 4294967295 rather than -1. The
                    // issue code follows at 28.
                    case MercurySCPTransType.tranTypeCardFull:
						_CardNumber = BitConverter.ToUInt32(baRawData, INDEX_CARD_NUMBER);
						currentOffset = INDEX_ISSUE_CODE;
						break;
                    // Here the card number is an 8-byte double at bytes 24–31. Convert.ToInt64
                    // rounds it half to even and throws OverflowException for NaN or out-of-range
                    // values, which ends up in the catch below. The issue code follows at 32.
                    case MercurySCPTransType.tranTypeDblCardFull:
						_CardNumber = Convert.ToInt64(BitConverter.ToDouble(baRawData, INDEX_CARD_NUMBER));
						currentOffset = 32;
						break;
                    // Both 64-bit types read a signed Int64 at bytes 24–31. They differ only in
                    // the width of the issue code handled next.
                    case MercurySCPTransType.tranTypeI64CardFull:
                    case MercurySCPTransType.tranTypeI64CardFullIc32:
						_CardNumber = BitConverter.ToInt64(baRawData, INDEX_CARD_NUMBER);
			            // issue code begins after card number.
						currentOffset = 32;
						break;
	            }
				// A 32-bit issue code occupies bytes 32–35, which pushes the floor number to 36.
				if(fullType == MercurySCPTransType.tranTypeI64CardFullIc32)
				{
					_IssueCode = BitConverter.ToInt32(baRawData, currentOffset);
					currentOffset = 36; // our floor number comes 4 bytes later now.
				}
				else
				{
					// Every other type reads a 16-bit unsigned issue code, so values up to 65535
					// stay positive in the Int32 field. The floor follows two bytes later: at 30
					// for the 32-bit card layout and at 34 for the double and 64-bit layouts.
					_IssueCode = BitConverter.ToUInt16(baRawData, currentOffset);
					if(fullType == MercurySCPTransType.tranTypeCardFull)
						currentOffset = INDEX_FLOOR_NUMBER;
					else
						currentOffset = 34;
				}
				
                // Worked example: for tranTypeI64CardFullIc32 the reads cover bytes 16–17, 20–23,
                // 24–31, 32–35 and 36–37, so the buffer needs at least 38 bytes.
                _FloorNumber = BitConverter.ToInt16(baRawData, currentOffset);
            }
            catch (Exception ex)
            {
                // Any decode or conversion failure is traced and rethrown unchanged.
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Binds all five values. Each SqlDbType matches its property's width: SmallInt for Int16,
        /// Int for Int32 and BigInt for Int64.
        /// </summary>
        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // Create the SQL command object.
            var command = new SqlCommand("ID_TransCardFullCreate", connection);


            var param = new SqlParameter("@Format_Number", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, FormatNumber);
            command.Parameters.Add(param);

            param = new SqlParameter("@Facility_Code", SqlDbType.Int);
            SqlParamHelper.SetInt(param, FacilityCode);
            command.Parameters.Add(param);

            param = new SqlParameter("@Card_Number", SqlDbType.BigInt);
            SqlParamHelper.SetLong(param, CardNumber);
            command.Parameters.Add(param);

            param = new SqlParameter("@Issue_Code", SqlDbType.Int);
            SqlParamHelper.SetInt(param, IssueCode);
            command.Parameters.Add(param);

            param = new SqlParameter("@Floor_Number", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, FloorNumber);
            command.Parameters.Add(param);

			return command;
		}
 	}// TypeCardFull
}
