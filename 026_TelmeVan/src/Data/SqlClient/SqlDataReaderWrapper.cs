/*
 * Adapts a SqlDataReader to the IIndexibleValue_get interfaces, so code written against them can
 * read the current row by column name or ordinal. Both indexers are explicit implementations,
 * usable only through the interface types. They return null when no reader is set; otherwise the
 * reader's own indexer supplies the value, including DBNull for NULL columns.
 */
using TelmeVan.Collections.Generic;
using System.Data.SqlClient;

namespace TelmeVan.Data.SqlClient
{
    public class SqlDataReaderWrapper : IIndexibleValue_get<string, object>, IIndexibleValue_get<int, object>
    {
        /// <summary>
        /// Chains with a null reader, so every lookup returns null until DataSource is assigned.
        /// </summary>
        public SqlDataReaderWrapper() : this(null) { }

        public SqlDataReaderWrapper(SqlDataReader reader)
        {
            this.DataSource = reader;
        }

        public SqlDataReader DataSource { get; set; }

        object IIndexibleValue_get<string, object>.this[string index]
        {
            get
            {
                if (DataSource != null)
                {
                    return this.DataSource[index];
                }
                else
                {
                    return null;
                }
            }
        }

        object IIndexibleValue_get<int, object>.this[int index]
        {
            get
            {
                if (DataSource != null)
                {
                    return this.DataSource[index];
                }
                else
                {
                    return null;
                }
            }
        }
    }
}
