/*
 * Loads the transaction codes for a source type and transaction type from the system database and
 * exposes them as an array of code, code-map and description records. TransactionDefinition runs
 * the query in its constructor and again in each setter of SourceType, TransactionType or
 * IncludeSoftwareTransactions, so Items follows the latest three values. Setting two of them runs
 * two queries, and the first still uses the other's old value. Rows are limited to the current
 * culture, and failures are written to trace and rethrown.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common
{
	/// <summary>
	/// Holds one row of the query: the transaction code, its code-map value and its description.
	/// </summary>
	[Serializable]
    public class TransactionCodeDescriber
    {
        /// <summary>
        /// Marks a describer built without a code; the parameterless constructor uses it.
        /// </summary>
        const int Invalid_Selection = -1;

        private int _nTransactionCode = Invalid_Selection;
        private long _nCodeMapValue = 0;
        private string _strTransactionDescription = string.Empty;

        public int TransactionCode
        {
            get
            {
                return _nTransactionCode;
            }
            set
            {
                _nTransactionCode = value;
            }
        }
        public string TransactionDescription
        {
            get
            {
                return _strTransactionDescription;
            }
            set
            {
                _strTransactionDescription = value;
            }
        }
        public long CodeMapValue
        {
            get
            {
                return _nCodeMapValue;
            }
            set
            {
                _nCodeMapValue = value;
            }
        }

        public TransactionCodeDescriber()
            : this(Invalid_Selection, 0, string.Empty)
        {
        }

        public TransactionCodeDescriber(int nTransCode, string strTransDescription)
            : this(nTransCode, 0, strTransDescription)
        {
        }

        [System.ComponentModel.Localizable(false)]
        public TransactionCodeDescriber(int nTransCode, long nCodeMapValue, string strTransDescription)
		{
			// The assignments only store fields; the try just traces and rethrows anything raised.
			try
			{
				TransactionCode = nTransCode;
				CodeMapValue = nCodeMapValue;
				TransactionDescription = strTransDescription;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}
	}

    [Serializable]
    public class TransactionDefinition
    {
        const int InvalidSelection = -1;

        /// <summary>
        /// Both selections start at -1, and software codes are included unless a caller turns them
        /// off.
        /// </summary>
        private int _nSourceType = InvalidSelection;
        private int _nTransactionType = InvalidSelection;
        private bool _bIncludeSoftwareTransactionCodes = true;

		public int SourceType
        {
            get
            {
                return _nSourceType;
            }

            set
            {
                // Each setter stores its value and then requeries the database, replacing Items.
                _nSourceType = value;
                PopulateTransactionCodes(_nSourceType, _nTransactionType, _bIncludeSoftwareTransactionCodes);
            }
        }

        public int TransactionType
        {
            get
            {
                return _nTransactionType;
            }

            set
            {
                _nTransactionType = value;
                PopulateTransactionCodes(_nSourceType, _nTransactionType, _bIncludeSoftwareTransactionCodes);
            }
        }

        public bool IncludeSoftwareTransactions
        {
            get
            {
                return _bIncludeSoftwareTransactionCodes;
            }

            set
            {
                _bIncludeSoftwareTransactionCodes = value;
                PopulateTransactionCodes(_nSourceType, _nTransactionType, _bIncludeSoftwareTransactionCodes);
            }
        }

        public TransactionCodeDescriber[] Items { get; private set; }

        public TransactionDefinition() : this(InvalidSelection, InvalidSelection)
        {
        }

        public TransactionDefinition(int SourceType, int TransactionType) :
            this(SourceType, TransactionType, true)
        {
        }

        [System.ComponentModel.Localizable(false)]
		public TransactionDefinition(int SourceType, int TransactionType, bool IncludeSoftwareTransactions)
        {
            try
            {
                // Fields are assigned directly rather than through the properties, so the query
                // runs once, after all three values are in place.
                _nSourceType = SourceType;
                _nTransactionType = TransactionType;
                _bIncludeSoftwareTransactionCodes = IncludeSoftwareTransactions;
                PopulateTransactionCodes(_nSourceType, _nTransactionType, _bIncludeSoftwareTransactionCodes);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        [System.ComponentModel.Localizable(false)] 
        private void PopulateTransactionCodes(int nSourceType, int nTransactionType, bool bIncludeSoftwareTransactions)
        {
            try
            {
                var tblTransactionCodes = new DataTable();
                DataView dvTransactionCodes;
                
                // The connection is disposed at the end of this block, but the filled DataTable
                // and its view stay usable after it.
                using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var command = new SqlCommand("ID_GetTransactionCodesGivenSourceAndTransactionType", connection)
                                    { CommandType = CommandType.StoredProcedure };

                    SqlParameter param = new SqlParameter("SourceType_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, nSourceType);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@TransactionType_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, nTransactionType);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@IncludeSoftwareTransactions", SqlDbType.Bit);
                    SqlParamHelper.SetBool(param, bIncludeSoftwareTransactions);
                    command.Parameters.Add(param);

                    using (var dataAdapter = new SqlDataAdapter(command))
                    {
                        dataAdapter.Fill(tblTransactionCodes);
                    }

                    dvTransactionCodes = tblTransactionCodes.DefaultView;
                    // Keeps only rows whose Culture column equals the current thread culture's
                    // AdjustedLCID value.
                    dvTransactionCodes.RowFilter = $"Culture = {System.Threading.Thread.CurrentThread.CurrentCulture.AdjustedLCID()}";
                }

                // For reader sources with access-granted transactions, rows whose Tran_Code is the
                // time-and-attendance entry code are dropped; every other combination keeps all
                // filtered rows. ToTable copies only the rows that pass the culture filter.
                var transactionCodes = nSourceType == (int)TransactionStep_SourceTypes.Reader &&
                    nTransactionType == (int)TransactionStep_TransactionTypes.Access_Granted
                    ? dvTransactionCodes.ToTable().Rows.Cast<DataRow>().Where(dr => (int)SqlParamHelper.GetInt(dr["Tran_Code"]) != (int)TransactionCode.Time_And_Attendance_Entry)
                    : dvTransactionCodes.ToTable().Rows.Cast<DataRow>();

                // Items is replaced only after every row converts. If the query or a conversion
                // throws, the catch rethrows and Items keeps its previous array; in the
                // constructor the object is never created.
                Items = transactionCodes.Select(dr => new TransactionCodeDescriber(
                    SqlParamHelper.GetInt(dr["Tran_Code"]),
                    SqlParamHelper.GetLong(dr["CodeMap"]),
                    SqlParamHelper.GetString(dr["Description"]))).ToArray();
            }

            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }
    }
}
