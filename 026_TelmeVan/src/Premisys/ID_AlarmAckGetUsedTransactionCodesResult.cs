/*
 * Carries one row of a LINQ to SQL result: a required int column and four nullable SmallInt
 * columns. LINQ to SQL writes the private fields named in each Column attribute's Storage. Code
 * that sets a property instead goes through the compare-then-assign setter.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;

    public partial class ID_AlarmAckGetUsedTransactionCodesResult
    {
        /// <summary>
        /// The column is Int NOT NULL, so this is a plain int; an instance from the empty
        /// constructor holds 0 here until a row or caller sets it.
        /// </summary>
        private int _AlarmAckTrigger_ID;

        /// <summary>
        /// SmallInt maps to short, so values range from -32768 to 32767; null means the column had
        /// no value.
        /// </summary>
        private short? _SourceType_ID;

        private short? _SourceItemDBID;

        private short? _TransactionType_ID;

        private short? _TransactionCode;

        public ID_AlarmAckGetUsedTransactionCodesResult()
        {
        }

        [Column(Storage="_AlarmAckTrigger_ID", DbType="Int NOT NULL")]
        public int AlarmAckTrigger_ID
        {
            get
            {
                return this._AlarmAckTrigger_ID;
            }
            set
            {
                if ((this._AlarmAckTrigger_ID != value))
                {
                    this._AlarmAckTrigger_ID = value;
                }
            }
        }

        [Column(Storage="_SourceType_ID", DbType="SmallInt")]
        public short? SourceType_ID
        {
            get
            {
                return this._SourceType_ID;
            }
            set
            {
                // Comparing short? with short? is lifted: null and null are equal, so setting null
                // twice writes nothing, while 12 over null is written.
                if ((this._SourceType_ID != value))
                {
                    this._SourceType_ID = value;
                }
            }
        }

        [Column(Storage="_SourceItemDBID", DbType="SmallInt")]
        public short? SourceItemDBID
        {
            get
            {
                return this._SourceItemDBID;
            }
            set
            {
                if ((this._SourceItemDBID != value))
                {
                    this._SourceItemDBID = value;
                }
            }
        }

        [Column(Storage="_TransactionType_ID", DbType="SmallInt")]
        public short? TransactionType_ID
        {
            get
            {
                return this._TransactionType_ID;
            }
            set
            {
                if ((this._TransactionType_ID != value))
                {
                    this._TransactionType_ID = value;
                }
            }
        }

        [Column(Storage="_TransactionCode", DbType="SmallInt")]
        public short? TransactionCode
        {
            get
            {
                return this._TransactionCode;
            }
            set
            {
                if ((this._TransactionCode != value))
                {
                    this._TransactionCode = value;
                }
            }
        }
    }
}
