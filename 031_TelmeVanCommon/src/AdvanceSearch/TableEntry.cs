using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Xml.Linq;

namespace TelmeVan.Common.AdvanceSearch
{
    /// <summary>
    /// A table of the CardHolders database as the advanced search sees it: its role (from the
    /// table's name, else from its row in the Properties table), its primary key and its columns.
    /// </summary>
    public class TableEntry
    {
        /// <summary>Reads the table's primary key and columns over the open connection.</summary>
        public TableEntry(SqlConnection connection, string tableName, string objectOwner)
        {
            TableName = tableName;
            ObjectOwner = objectOwner;
            TableType = ReadTableType(connection, tableName);
            Fields = new List<FieldEntry>();

            string primaryKeyName = null;
            using (var command = new SqlCommand("sp_pkeys", connection) { CommandType = CommandType.StoredProcedure })
            {
                command.Parameters.AddWithValue("@table_name", tableName);
                command.Parameters.AddWithValue("@table_owner", objectOwner);
                using (var reader = command.ExecuteReader())
                    if (reader.Read())
                        primaryKeyName = reader.GetString(reader.GetOrdinal("COLUMN_NAME"));
            }

            var columns = new List<Tuple<string, string, int>>();
            using (var command = new SqlCommand("sp_columns", connection) { CommandType = CommandType.StoredProcedure })
            {
                command.Parameters.AddWithValue("@table_name", tableName);
                command.Parameters.AddWithValue("@table_owner", objectOwner);
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        columns.Add(Tuple.Create(reader.GetString(reader.GetOrdinal("COLUMN_NAME")),
                            reader.GetString(reader.GetOrdinal("TYPE_NAME")), Convert.ToInt32(reader["PRECISION"])));
            }

            AddFields(columns, primaryKeyName);
        }

        /// <summary>
        /// Adds one FieldEntry a column, the primary key first so that the other fields can be
        /// told apart from it.
        /// </summary>
        internal void AddFields(IEnumerable<Tuple<string, string, int>> columns, string primaryKeyName)
        {
            foreach (var column in columns.OrderBy(c => string.Equals(c.Item1, primaryKeyName, StringComparison.OrdinalIgnoreCase) ? 0 : 1))
            {
                var field = new FieldEntry(this, column.Item1, column.Item2, column.Item3);
                if (PrimaryKey == null && string.Equals(column.Item1, primaryKeyName, StringComparison.OrdinalIgnoreCase))
                {
                    field.FieldType = FieldType.PrimaryKey;
                    PrimaryKey = field;
                }
                Fields.Add(field);
            }
        }

        private static TableType ReadTableType(SqlConnection connection, string tableName)
        {
            switch (tableName.ToUpperInvariant())
            {
                case "CARDHOLDERS": return TableType.Base;
                case "CARDHOLDEREXT": return TableType.Extended;
                case "CARDHOLDERKEYS": return TableType.Keys;
                case "BADGETYPE": return TableType.BadgeType;
            }

            using (var command = new SqlCommand("SELECT [Type] FROM [Properties] WHERE [TableName] = @tableName", connection))
            {
                command.Parameters.AddWithValue("@tableName", tableName);
                var type = command.ExecuteScalar() as string;
                TableType result;
                return type != null && Enum.TryParse(type, true, out result) ? result : TableType.Other;
            }
        }

        public string TableName { get; set; }

        public string ObjectOwner { get; set; }

        public TableType TableType { get; set; }

        public FieldEntry PrimaryKey { get; set; }

        public List<FieldEntry> Fields { get; private set; }

        /// <summary>The search columns: the Data fields, without those that hold no value when asked.</summary>
        public List<XElement> SearchXMLElements(bool useAliasName, bool hideUnusedColumns)
        {
            return Fields.Where(f => f.FieldType == FieldType.Data && (!hideUnusedColumns || f.HasValues))
                .Select(f => f.BuildSearchXMLEntity(useAliasName)).ToList();
        }

        /// <summary>The report columns: the Data fields.</summary>
        public List<XElement> ReportXMLElements()
        {
            return Fields.Where(f => f.FieldType == FieldType.Data).Select(f => f.BuildReportXMLEntity()).ToList();
        }
    }
}
