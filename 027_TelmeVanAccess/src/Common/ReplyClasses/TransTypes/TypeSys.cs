/*
 * Decodes a system reply's 16-bit error code at offset 16 and builds an ID_TransSysCreate command
 * from it and the initial transaction code. Command building ends with a virtual hook that adds
 * four communication parameters. This class fills them with -1, while a subclass can override the
 * hook to supply real values and still reuse the rest of the command.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

/******************************************************************************
'
'	CLASS:	TypeSys
'
'	DESCRIPTION:
'		This object represents the System transaction.
'
'	CONSTRUCTOR ARGUMENTS:
'		nPanel - number of panel the information comes from
'		baRawData - the raw binary date containing the transaction
'
'******************************************************************************/

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable]
    public class TypeSys : SCPReplyTransaction
    {
        /// <summary>
        /// Protected so that subclasses can place their own fields relative to the same payload
        /// start.
        /// </summary>
        protected const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_ERROR_CODE = INDEX_TRANSACTION_ARG;
        private const int NULL_INT = -1; 

        protected const int MAX_TRANSACTION_TYPE_DATA = 502;

        /// <summary>
        /// Protected so that derived descriptions can read the error code directly.
        /// </summary>
        protected Int16 _ErrorCode;

        // Data Properties

        public Int16 ErrorCode
        {
            get
            {
                return _ErrorCode;
            }
            set
            {
                _ErrorCode = value;
            }
        }

        public override string Description
        {
            get
            {
                string s = base.Description +
                    Environment.NewLine +
                    "\tErrorCode:" + this._ErrorCode.ToString();

                return s;
            }
        }
        /// <summary>
        /// Panel -1 and a zeroed 120-byte buffer give an error code of zero.
        /// </summary>
        public TypeSys() : this(-1, new byte[120])
        {
        }

        [System.ComponentModel.Localizable(false)]
        public TypeSys(Int16 Panel, byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                // Needs a buffer of at least 18 bytes; shorter input throws here, and the error is
                // traced and rethrown.
                _ErrorCode = BitConverter.ToInt16(baRawData, INDEX_ERROR_CODE);
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            SqlCommand cmd = new SqlCommand("ID_TransSysCreate", connection);
            SqlParameter param = new SqlParameter("@InitialTransCode", System.Data.SqlDbType.SmallInt);
            // InitialTransCode comes from the base class and is cast to int, then passed through
            // SetInt into a SmallInt parameter.
            SqlParamHelper.SetInt(param, (int)InitialTransCode);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Error_Code", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.ErrorCode);
            cmd.Parameters.Add(param);

            // Called last, so an override's parameters are added after the two common ones.
            AddAdditionalSysParameters(cmd);
            
            return cmd;
        }

        /// <summary>
        /// An override replaces this whole method, so it must add all four parameter names itself,
        /// as TypeSysComm does.
        /// </summary>
        protected virtual void AddAdditionalSysParameters(SqlCommand command)
        {
            SqlParameter param = new SqlParameter("@Cur_Prim_Comm", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, -1); // Not enough information to fully populate this field
            command.Parameters.Add(param);

            param = new SqlParameter("@Cur_Alt_Comm", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, -1); // Not enough information to fully populate this field
            command.Parameters.Add(param);

            param = new SqlParameter("@Prev_Prim_Comm", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, -1); // Not enough information to fully populate this field
            command.Parameters.Add(param);

            param = new SqlParameter("@Prev_Alt_Comm", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, -1); // Not enough information to fully populate this field
            command.Parameters.Add(param);
        }

    }
}
