/*
 * Serializes a DataTable to comma-separated text: an optional header line of column names, then
 * one line per row, with every field passed through ToCsvField.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Text;

namespace TelmeVan.Extensions
{
    [Localizable(false)]
    public static class DataTableExtensions
    {        
        /// <summary>
        /// Returns a string of csv.  comma separator currently is not setup to be configurable
        /// </summary>
        public static String ToCsv(this DataTable dataTable, bool includeColumnHeaders = true)
        {
            StringBuilder sb = new StringBuilder();

            // A table with no columns returns null rather than an empty string, even when headers
            // are requested.
            if (dataTable.Columns.Count == 0)
            {
                return null;
            }

            if (includeColumnHeaders)
            {
                IEnumerable<String> columnHeaderNames = dataTable.Columns.Cast<DataColumn>().Select(col => col.ColumnName.ToCsvField());
                sb.AppendLine(String.Join(",", columnHeaderNames));
            }

            foreach (DataRow row in dataTable.Rows)
            {
                // Each value goes through ToString first, so DBNull becomes an empty field and
                // numbers and dates follow the current culture.
                IEnumerable<String> fields = row.ItemArray.Select(field => field.ToString().ToCsvField());
                // AppendLine ends every line, the last included, with Environment.NewLine.
                sb.AppendLine(String.Join(",", fields));
            }

            return sb.ToString();
        }
    }
}
