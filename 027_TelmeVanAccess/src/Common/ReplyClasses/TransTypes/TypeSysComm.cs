/*
 * Extends the system reply with four 16-bit communication values that follow the error code. The
 * TypeSys constructor parses the error code first, and this constructor then reads offsets 18 to
 * 25. The override of AddAdditionalSysParameters replaces the -1 placeholders with the parsed
 * values, while TypeSys still builds the rest of ID_TransSysCreate unchanged.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

/******************************************************************************
'
'	CLASS:	TypeSysComm
'
'	DESCRIPTION:
'		This object represents the System Communications transaction.
'
'	CONSTRUCTOR ARGUMENTS:
'		nPanel - number of panel the information comes from
'		baRawData - the raw binary date containing the transaction
'
'******************************************************************************/
namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable]
    public class TypeSysComm : TypeSys
    {
        /// <summary>
        /// The offsets follow the error code at 16: current primary at 18, previous primary at 20,
        /// current alternate at 22 and previous alternate at 24.
        /// </summary>
        private const int INDEX_CUR_PRIM_COMM = INDEX_TRANSACTION_ARG + 2;
        private const int INDEX_PREV_PRIM_COMM = INDEX_CUR_PRIM_COMM + 2;
        private const int INDEX_CUR_ALT_COMM = INDEX_PREV_PRIM_COMM + 2;
        private const int INDEX_PREV_ALT_COMM = INDEX_CUR_ALT_COMM + 2;

        private Int16 _CurrentPrimaryComm;
        private Int16 _PreviousPrimaryComm;
        private Int16 _CurrentAlternateComm;
        private Int16 _PreviousAlternateComm;

        // Data Properties

        public Int16 CurrentPrimaryComm
        {
            get
            {
                return _CurrentPrimaryComm;
            }
            set
            {
                _CurrentPrimaryComm = value;
            }
        }

        public Int16 PreviousPrimaryComm
        {
            get
            {
                return _PreviousPrimaryComm;
            }
            set
            {
                _PreviousPrimaryComm = value;
            }
        }

        public Int16 CurrentAlternateComm
        {
            get
            {
                return _CurrentAlternateComm;
            }
            set
            {
                _CurrentAlternateComm = value;
            }
        }

        public Int16 PreviousAlternateComm
        {
            get
            {
                return _PreviousAlternateComm;
            }
            set
            {
                _PreviousAlternateComm = value;
            }
        }

        /// <summary>
        /// Not touched by the parsing or by the command this class builds.
        /// </summary>
        public bool SoftwareGenerated { get; set; }

        public override string Description
        {
            get
            {
                // The four communication values are appended after the TypeSys description,
                // tab-separated on one line.
                string s = base.Description +
                    Environment.NewLine +
                    "\tError Code:" + this._ErrorCode.ToString() +
                    "\tCurrent Primary:" + this._CurrentPrimaryComm.ToString() +
                    "\tPrevious Primary:" + this._PreviousPrimaryComm.ToString() +
                    "\tCurrent Alt:" + this._CurrentAlternateComm.ToString() +
                    "\tPrevious Alt:" + this._PreviousAlternateComm.ToString();

                return s;
            }
        }

        /// <summary>
        /// Panel -1 and a zeroed 120-byte buffer leave all four values at zero, so the command
        /// sends zeros here instead of the -1 placeholders TypeSys uses.
        /// </summary>
        public TypeSysComm() : this(-1, new byte[120])
        {
        }

        [System.ComponentModel.Localizable(false)]
        public TypeSysComm(Int16 Panel, byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                // These reads run only after TypeSys has parsed the error code, and they need a
                // buffer of at least 26 bytes.
                _CurrentPrimaryComm = BitConverter.ToInt16(baRawData, INDEX_CUR_PRIM_COMM);
                _PreviousPrimaryComm = BitConverter.ToInt16(baRawData, INDEX_PREV_PRIM_COMM);
                _CurrentAlternateComm = BitConverter.ToInt16(baRawData, INDEX_CUR_ALT_COMM);
                _PreviousAlternateComm = BitConverter.ToInt16(baRawData, INDEX_PREV_ALT_COMM);
            }
            catch (Exception e)
            {
                // Traced and rethrown, so a short buffer fails construction instead of leaving the
                // fields at zero.
                e.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Uses the same four parameter names as the TypeSys version, in an order that differs from
        /// the buffer's: current primary, current alternate, previous primary, then previous
        /// alternate.
        /// </summary>
        protected override void AddAdditionalSysParameters(SqlCommand command)
        {
            SqlParameter param = new SqlParameter("@Cur_Prim_Comm", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.CurrentPrimaryComm);
            command.Parameters.Add(param);

            param = new SqlParameter("@Cur_Alt_Comm", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.CurrentAlternateComm);
            command.Parameters.Add(param);

            param = new SqlParameter("@Prev_Prim_Comm", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.PreviousPrimaryComm);
            command.Parameters.Add(param);

            param = new SqlParameter("@Prev_Alt_Comm", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.PreviousAlternateComm);
            command.Parameters.Add(param);
        }
    }
}
