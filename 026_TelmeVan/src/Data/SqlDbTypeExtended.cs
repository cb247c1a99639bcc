/*
 * Describes SQL Server data types by pairing each SqlDbType enum member with the variable, length
 * and prec columns from the server's systypes catalog. Enumerate queries the database named by
 * AppContext.One.Settings.SystemDBConnStr and keeps only rows whose name matches a SqlDbType
 * member, ignoring case. It caches the list in a static field, so later calls reuse it. Find
 * searches that cached list by name. ToString returns the type name.
 */
using System.Data;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace TelmeVan.Data
{
    public class SqlDbTypeExtended
    {

        #region Fields
        /// <summary>
        /// Shared by all callers. Null or empty counts as not loaded, so a query that returned no
        /// matching rows runs again on every call.
        /// </summary>
        private static List<SqlDbTypeExtended> _dataTypes = null;
        #endregion Fields

        #region Constructors
        public SqlDbTypeExtended(SqlDbType baseType, Boolean isVariable, short length, short? prec)
        {
            this.BaseType = baseType;
            this.Name = baseType.ToString();
            this.IsVariable = isVariable;
            this.Length = length;
            // prec is kept as MaxLength only for variable-length types and fixed-length Char,
            // NChar and Binary. For example, an Int type gets MaxLength null whatever prec was.
            if (isVariable || this.BaseType == SqlDbType.Char || this.BaseType == SqlDbType.Binary || this.BaseType == SqlDbType.NChar)
            {
                this.MaxLength = prec;
            }
            else
            {
                this.MaxLength = null;
            }
        }
        #endregion Constructors

        #region Properties
        public SqlDbType BaseType { get; private set; }
        public String Name { get; private set; }
        public Boolean IsVariable { get; private set; }
        public short Length { get; private set; }
        public short? MaxLength { get; private set; }
        #endregion Properties

        #region Methods
        public static List<SqlDbTypeExtended> Enumerate()
        {
            if (_dataTypes == null || _dataTypes.Count == 0)
            {
                // Enum names are the filter: catalog types with no SqlDbType member are skipped.
                // For example, a row named "nvarchar" matches NVarChar through the
                // case-insensitive comparison.
                List<String> sqlDbTypeNamesSupported = new List<string>(Enum.GetNames(typeof(SqlDbType)));
                List<SqlDbTypeExtended> dataTypes = new List<SqlDbTypeExtended>();

                using (var con = new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    con.Open();
                    using (var cmd = new System.Data.SqlClient.SqlCommand("select name, variable, length, prec from systypes" +
                                                                    " WHERE name not like 'sql_variant'", con))
                    {
                        using (var reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                String name = reader.GetString(0);
                                if (sqlDbTypeNamesSupported.Contains(name, StringComparer.CurrentCultureIgnoreCase))
                                {
                                    SqlDbType baseType = (SqlDbType)Enum.Parse(typeof(SqlDbType), name, true);
                                    Boolean isVariable = false;
                                    // NULL columns fall back to defaults: isVariable false, length
                                    // -1 and prec 0. prec is nullable but never ends up null here.
                                    if (!reader.IsDBNull(1)) isVariable = reader.GetBoolean(1);
                                    short length = -1;
                                    if (!reader.IsDBNull(2)) length = reader.GetInt16(2);
                                    short? prec = 0;
                                    if (!reader.IsDBNull(3)) prec = reader.GetInt16(3);

                                    dataTypes.Add(new SqlDbTypeExtended(baseType, isVariable, length, prec));
                                }
                            }
                            reader.Close();
                        }
                    }

                }
                // The cache is assigned only after the reader finishes, so an exception during the
                // query leaves the previous cache unchanged.
                _dataTypes = dataTypes;
            }
            return _dataTypes;
        }

        /// <summary>
        /// Compares upper-cased names on both sides and returns null when nothing matches. The
        /// first call runs Enumerate's database query. name must not be null.
        /// </summary>
        public static SqlDbTypeExtended Find(String name)
        {
            var dataTypeInfo = SqlDbTypeExtended.Enumerate().Where((dataType) =>
            {
                return dataType.Name.ToUpper() == name.ToUpper();
            }).FirstOrDefault();

            return dataTypeInfo;
        }

        public override string ToString()
        {
            return Name;
        }
        #endregion Methods

    }
}
