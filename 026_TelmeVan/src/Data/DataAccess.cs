using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

using TelmeVan.Cardholders;
using TelmeVan.Extensions;
using TelmeVan.Properties;
using System.Resources;
using TelmeVan.Logging;

namespace TelmeVan.Data
{
    /// <summary>
    /// This class is a data access class 
    /// </summary>
    [Serializable]
    [Localizable(false)]
    public class DataAccess
    {
        #region SQL Constants
        private const string SpColumnsTypeName = "TYPE_NAME";
        private const string SpColumnsColumnName = "COLUMN_NAME";
        private const string SpColumnsColumnDef = "COLUMN_DEF";
        private const string SpColumnsStoredProcedure = "sp_columns";
        private const string SpColumnsParamTableName = "@table_name";
        #endregion

        private const string QuoteChar = "'";

        #region Member Variables
        private readonly Dictionary<string, string> _tableDeleteMap = new Dictionary<string, string>();
        private readonly Dictionary<string, string> _tableInsertMap = new Dictionary<string, string>();
        private readonly Dictionary<string, string> _tableSelectMap = new Dictionary<string, string>();
        private readonly Dictionary<string, string> _tableUpdateMap = new Dictionary<string, string>();

        private readonly object _resourceMgrLock;
        private decimal _identity;
        private ResourceManager _resourceMgr;
        #endregion

        #region Constructors
        public DataAccess()
        {
            this._resourceMgr = null;
            this._resourceMgrLock = new object();
        }
        #endregion

        /// <summary>
        /// ResourceManager for the data access layer.
        /// </summary>
        public ResourceManager ResourceManager
        {
            get
            {
                lock (this._resourceMgrLock)
                {
                    if (this._resourceMgr == null)
                    {
                        this._resourceMgr = new ResourceManager("TelmeVan.Data.Renamespace.English",
                            System.Reflection.Assembly.GetExecutingAssembly());
                    }
                }
                return this._resourceMgr;
            }
        }

        public static TableInfo GetTableSchemaInformation(string connStr, string tableName)
        {
            TableInfo tableInfo = null;
            try
            {
                using (var sqlConn = new SqlConnection(connStr))
                {
                    string sqlText = $"SELECT * FROM [{tableName.Replace("]", "]]")}] WHERE 0 = 1";
                    using (var sqlCommand = new SqlCommand(sqlText, sqlConn))
                    {
                        sqlConn.Open();
                        using (var reader = sqlCommand.ExecuteReader(CommandBehavior.KeyInfo))
                        {
                            tableInfo = new TableInfo(reader.GetSchemaTable());
                            for (var i = 0; i < reader.FieldCount; i++)
                            {
                                tableInfo.AddColumnInfo(reader.GetName(i), reader.GetDataTypeName(i), reader.GetFieldType(i));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            return tableInfo;
        }

        private const string EmptyDatasetName = "Empty DataSet";

        /// <summary>
        /// Fills in a DataSet based on a DBRelationSet where all included tables are filled based on the filter or sort criteria provided.
        /// </summary>
        /// <param name="relationSet">The DBRelationSet.</param>
        /// <param name="filterObject">The DataFilter object to apply.</param>
        /// <param name="orderByObject">The DataOrder object.</param>
        /// <param name="includeData">True if data should be included. False if not.</param>
        public static DataSet FillDatasetFromRelation(DBRelationSet relationSet, DataFilter filterObject, DataOrder orderByObject, bool includeData)
        {
            // Create a Resultset.
            var newDataSet = new DataSet(DataAccess.EmptyDatasetName);
            try
            {
                // Create the filter for the related tables based on the actual result of the parent table.
                var childRelationFilter = new DataFilter();

                // Go through each Table Relationship Object setup.
                foreach (DBRelation relationShip in relationSet)
                {
                    // Populate the data return DataTable Object from the database using the BaseTable provided.
                    DataAccess.PopulateDataTable(relationShip.BaseTable, filterObject, orderByObject, ref newDataSet, includeData, relationSet.ConnectionString);
                    if (!String.IsNullOrEmpty(relationSet.ConnectionString))
                    {
                        // Create the SQL Filter for the OneToMany table.
                        if (includeData)
                        {
                            childRelationFilter = DataAccess.BuildFilterForRelatedData(relationShip.RelatedTable, newDataSet.Tables[relationShip.BaseTable.TableName].Rows, relationShip.PrimaryKeyColumn);
                        }
                        DataAccess.PopulateDataTable(relationShip.RelatedTable, childRelationFilter, orderByObject, ref newDataSet, includeData, relationSet.ConnectionString);
                        // Build out the DataRelation between the two tables.
                        DataRelation loadRelation = DataAccess.BuildDataRelation(relationShip, ref newDataSet);
                        // If the relationship already exists then skip it...
                        if (loadRelation != null && !newDataSet.Relations.Contains(loadRelation.RelationName)) newDataSet.Relations.Add(loadRelation);
                    }
                    // Name the DataSet after the relation set.
                    newDataSet.DataSetName = $"{relationSet.Name} Results";
                }
            }
            catch (Exception objException)
            {
                objException.WriteToTrace();
                AppContext.One.ExHandler.Handle(objException);
            }
            return newDataSet;
        }

        private string GetSelectForTable(string tableName)
        {
            if (!_tableSelectMap.ContainsKey(tableName))
            {
                // Get the table schema information.
                TableInfo ti = DataAccess.GetTableSchemaInformation(AppContext.One.Settings.CardholdersDBConnStr, tableName);
                // Get the columns and join them into one string minus the migration id field.
                List<ColumnInfo> columns = ti.ColumnInfoList;
                List<string> columnNames = columns.Where(f => !f.Name.Equals("MigrationId", StringComparison.InvariantCultureIgnoreCase))
                    .Select(f => $"[{f.Name.Replace("]", "]]")}]")
                    .ToList();
                string query = $"SELECT {String.Join(",", columnNames)} FROM [{tableName.Replace("]", "]]")}] WHERE 1 = 0";
                using (var sqlConn = new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.CardholdersDBConnStr))
                {
                    sqlConn.Open();
                    using (var sqlCmd = new System.Data.SqlClient.SqlCommand(query, sqlConn))
                    {
                        using (var dataAdapter = new SqlDataAdapter(sqlCmd))
                        {
                            using (var builder = new SqlCommandBuilder(dataAdapter))
                            {
                                // Configure the quote prefix and suffix to show explicit square brackets around all columns and table names.
                                builder.QuotePrefix = "[";
                                builder.QuoteSuffix = "]";
                                if (!_tableDeleteMap.ContainsKey(tableName))
                                    _tableDeleteMap.Add(tableName, builder.GetDeleteCommand().CommandText);
                                if (!_tableInsertMap.ContainsKey(tableName))
                                    _tableInsertMap.Add(tableName, builder.GetInsertCommand().CommandText);
                                if (!_tableUpdateMap.ContainsKey(tableName))
                                    _tableUpdateMap.Add(tableName, builder.GetUpdateCommand().CommandText);
                            }
                        }
                    }
                }
                _tableSelectMap.Add(tableName, query);
                return query;
            }
            return _tableSelectMap[tableName];
        }

        /// <summary>
        /// Saves changes made to a DataSet using a DBRelationSet pattern.
        /// </summary>
        /// <param name="relationSet">The DBRelationSet for a DataSet.</param>
        /// <param name="dataSetToSave">The DataSet to save.</param>
        /// <param name="changeClient">The client that made the changes.</param>
        /// <param name="changeUsername">The username that made the changes.</param>
        /// <param name="newCardholder">A flag indicating if the save is from a new Cardholder object.</param>
        /// <returns>A Boolean indicating whether the changes were successfully saved or not.</returns>
        public Boolean SaveDatasetUsingRelation(DBRelationSet relationSet, DataSet dataSetToSave, string changeClient, string changeUsername, Boolean newCardholder)
        {
            var results = false;
            try
            {
                if (relationSet.Count == 0) throw new ArgumentOutOfRangeException("relationSet", relationSet.Count, Properties.Resources.EmptyRelationset);
                if (dataSetToSave.Tables.Count == 0) throw new ArgumentOutOfRangeException("dataSetToSave", dataSetToSave.Tables.Count, Properties.Resources.NoTables);
                if (String.IsNullOrEmpty(changeUsername)) throw new ArgumentOutOfRangeException("changeUsername", changeUsername, Properties.Resources.ArgumentEmpty);

                // Only save if there are changes in the dataset.
                if (dataSetToSave.HasChanges())
                {
                    // Remove relationships so CommandBuilder executes properly.
                    dataSetToSave.Relations.Clear();
                    // Loop through all of the changed tables in the dataset and save.
                    foreach (DataTable workTable in dataSetToSave.GetChanges().Tables)
                    {
                        DBTableInfo tableInfo;
                        DataAccess.GetTableInformation(relationSet, workTable.TableName, out tableInfo);    // Get Table Object for table in dataset changes.
                        string connString = relationSet.ConnectionString;
                        workTable.TableName = tableInfo.TableName;
                        using (var objConnection = new SqlConnection(connString))
                        {
                            try
                            {
                                objConnection.Open();
                                string selectText = GetSelectForTable(tableInfo.TableName);
                                using (var cmdActual = new SqlCommand(selectText, objConnection))
                                {
                                    using (var daMain = new SqlDataAdapter(cmdActual))
                                    {
                                        using (var cbMain = new SqlCommandBuilder(daMain))
                                        {
                                            cbMain.QuotePrefix = "[";
                                            cbMain.QuoteSuffix = "]";
                                            daMain.DeleteCommand = cbMain.GetDeleteCommand();
                                            daMain.UpdateCommand = cbMain.GetUpdateCommand();
                                            daMain.InsertCommand = cbMain.GetInsertCommand();

                                            // Restore TableName to dataset saving.
                                            workTable.TableName = tableInfo.TableName;

                                            // If a new Cardholder needs to be saved, then the recently created ID should be brought back for dataset replenishment.
                                            if (newCardholder)
                                            {
                                                if (tableInfo.TableName.Equals("Cardholders", StringComparison.InvariantCultureIgnoreCase))
                                                    daMain.RowUpdated += DataAdapterRowUpdated;
                                                else
                                                    daMain.RowUpdated -= DataAdapterRowUpdated;
                                            }

                                            // Add in the logging code here.
                                            if (tableInfo.TableName.Equals("Cardholders", StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                daMain.RowUpdated += DataAdapterRowUpdatedLogging;
                                                daMain.RowUpdating += DataAdapterRowUpdatingLogging;
                                            }
                                            // Update the database with changes that were made to the main table.
                                            daMain.Update(workTable);
                                            if (tableInfo.TableName.Equals("Cardholders", StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                daMain.RowUpdated -= DataAdapterRowUpdatedLogging;
                                                daMain.RowUpdating -= DataAdapterRowUpdatingLogging;
                                            }

                                            // For inserts, notify the client interface of new data.
                                            if (newCardholder && tableInfo.TableName.Equals("Cardholders", StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                dataSetToSave.Tables["Cardholders"].Columns["CardHolder_ID"].ReadOnly = false;
                                                dataSetToSave.Tables["Cardholders"].Rows[0]["CardHolder_ID"] = _identity;
                                                dataSetToSave.Tables["Cardholders"].AcceptChanges();
                                                workTable.Columns["CardHolder_ID"].ReadOnly = false;
                                                workTable.Rows[0]["CardHolder_ID"] = _identity;
                                                workTable.AcceptChanges();
                                            }
                                        }
                                    }
                                }
                            }
                            catch (DBConcurrencyException ex)
                            {
                                System.Diagnostics.Trace.WriteLine("System.Data.DBConcurrencyException Error");
                                System.Diagnostics.Trace.WriteLine("Source:" + ex.Source + ", Description:" + ex.Message);
                                throw;
                            }
                            catch (Exception ex)
                            {
                                AppContext.One.Logger.Log($"Exception occurred during update of {workTable.TableName}.  Ensuring connection is closed.{Environment.NewLine}{ex.Message}{Environment.NewLine}{ex.StackTrace}", Category.Exception, Priority.Low);
                                if (objConnection.State == System.Data.ConnectionState.Open)
                                {
                                    objConnection.Close();
                                }
                                throw;
                            }
                        }
                    }
                    results = true;
                }
                else
                {
                    // No Changes, so nothing to do/communictate here...
                    results = true;
                }
            }
            catch (DBConcurrencyException ex)
            {
                System.Diagnostics.Trace.WriteLine("System.Data.DBConcurrencyException Error");
                System.Diagnostics.Trace.WriteLine("Source:" + ex.Source + ", Description:" + ex.Message);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
            return results;
        }

        /// <summary>
        /// Gets the list of tables in the database.
        /// </summary>
        /// <param name="cardholdersDbConnStr">The connection string.</param>
        /// <returns>List of table names.</returns>
        public static List<string> GetTables(string cardholdersDbConnStr)
        {
            List<string> dbTables = null;
            List<string> rhTables = null;
            try
            {
                using (var dataSet = new DataSet())
                {
                    using (var sqlConn = new SqlConnection(cardholdersDbConnStr))
                    {
                        sqlConn.Open();
                        using (var sqlCommand = new SqlCommand("sp_tables", sqlConn))
                        {
                            sqlCommand.CommandType = CommandType.StoredProcedure;
                            sqlCommand.Parameters.AddWithValue("@TABLE_TYPE", @"'TABLE'");

                            using (var sqlAdapter = new SqlDataAdapter(sqlCommand))
                            {
                                sqlAdapter.Fill(dataSet);
                            }
                        }
                    }
                    dbTables = dataSet.Tables[0].Rows.Cast<DataRow>().Select(row => row[2].ToString()).ToList();
                }
                using (var db = new CardholdersDataContext(cardholdersDbConnStr))
                {
                    rhTables = db.Properties.Select(p => p.TableName).ToList();
                }
            }
            catch (Exception ex)
            {
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            return dbTables.Intersect(rhTables, StringComparer.InvariantCultureIgnoreCase).ToList();
        }

        public static DataSet GetColumns(string tableName, string connStr)
        {
            DataSet dataSet = new DataSet();
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(connStr))
                {
                    sqlConn.Open();
                    using (SqlCommand sqlCommand = new SqlCommand(SpColumnsStoredProcedure, sqlConn))
                    {
                        sqlCommand.CommandType = CommandType.StoredProcedure;
                        sqlCommand.Parameters.AddWithValue("@TABLE_NAME", tableName);

                        using (var sqlAdapter = new SqlDataAdapter(sqlCommand))
                        {
                            sqlAdapter.Fill(dataSet);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            return dataSet;
        }

        public static Boolean GetTableForeignKey(string pkTable, string fkTable, string connStr, out string fkColumn, out string pkColumn)
        {
            var results = false;
            fkColumn = String.Empty;
            pkColumn = String.Empty;
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(connStr))
                {
                    sqlConn.Open();
                    using (SqlCommand sqlCommand = new SqlCommand("sp_fkeys", sqlConn))
                    {
                        sqlCommand.CommandType = System.Data.CommandType.StoredProcedure;

                        sqlCommand.Parameters.AddWithValue("@PKTABLE_NAME", pkTable);
                        sqlCommand.Parameters.AddWithValue("@FKTABLE_NAME", fkTable);

                        using (var sqlReader = sqlCommand.ExecuteReader())
                        {
                            if (sqlReader.Read())
                            {
                                var fkColOrdinal = sqlReader.GetOrdinal("FKCOLUMN_NAME");
                                var pkColOrdinal = sqlReader.GetOrdinal("PKCOLUMN_NAME");

                                fkColumn = sqlReader.GetString(fkColOrdinal);
                                pkColumn = sqlReader.GetString(pkColOrdinal);
                                results = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (AppContext.One.ExHandler.Handle(ex)) throw;
                results = false;
            }
            return results;

        }

        /// <summary>
        /// Populates a DataTable from a database using filter and sort criteria.
        /// </summary>
        /// <param name="sourceTableInfo">The DBTableInfo object the arguments refer to.</param>
        /// <param name="filterInfo">The filter object to use on the datatable.</param>
        /// <param name="sortInfo">The sort object to use on the datatable.</param>
        /// <param name="dataSetToAddTableTo">The dataset to add the new datatable to.</param>
        /// <param name="includeData">True: Save the data from the filter result. False: be filled with schema information only.</param>
        /// <param name="cardholdersConnectString">The ConnectionString to the cardholder database.</param>
        private static void PopulateDataTable(DBTableInfo sourceTableInfo, DataFilter filterInfo, DataOrder sortInfo, ref DataSet dataSetToAddTableTo, bool includeData, string cardholdersConnectString)
        {
            try
            {
                // Only bother to fill the table if the table doesn't already exist in the dataset.
                if (!dataSetToAddTableTo.Tables.Contains(sourceTableInfo.TableName))
                {
                    using (var sqlConn = new SqlConnection(cardholdersConnectString))
                    {
                        if (sqlConn.ConfirmConnection())
                        {
                            var sqlQuery = String.Format("SELECT * FROM [{0}]", sourceTableInfo.TableName.Replace("]", "]]"));
                            // If the filter passed in applies to the current table...
                            if (sourceTableInfo.TableName.Equals(filterInfo.DataTableName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                ApplyFilter(filterInfo, ref sqlQuery);
                                sortInfo.QuoteCharacter = DataAccess.QuoteChar;
                                ApplySortOrder(sortInfo, ref sqlQuery);
                            }
                            using (var sqlCommand = new SqlCommand(sqlQuery, sqlConn))
                            {
                                sqlCommand.CommandType = CommandType.Text;
                                using (var dataAdapter = new SqlDataAdapter(sqlCommand))
                                {
                                    dataAdapter.FillSchema(dataSetToAddTableTo, SchemaType.Source, sourceTableInfo.TableName);
                                    FillSchemaDefaultValues(sqlConn, dataSetToAddTableTo, sourceTableInfo.TableName);
                                    // See if we should fill the data on the next go round - otherwise just return schema information.
                                    if (includeData)
                                    {
                                        dataAdapter.Fill(dataSetToAddTableTo.Tables[sourceTableInfo.TableName]);
                                    }
                                    // Change the TableName of the new Table to the standard TableName not the table name returned from the query
                                    dataSetToAddTableTo.Tables[sourceTableInfo.TableName].TableName = sourceTableInfo.TableName;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception objException)
            {
                objException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(objException)) throw;
            }
        }

        private static void FillSchemaDefaultValues(SqlConnection dbConnection, DataSet dataSetToAddTableTo, string tableName)
        {
            DataSet defaultsFromDatabase;
            using (var cmdColumns = new SqlCommand(SpColumnsStoredProcedure, dbConnection))
            {
                cmdColumns.CommandType = CommandType.StoredProcedure;
                cmdColumns.Parameters.AddWithValue(SpColumnsParamTableName, tableName);

                defaultsFromDatabase = new DataSet();
                using (var daColumns = new SqlDataAdapter(cmdColumns))
                {
                    daColumns.Fill(defaultsFromDatabase);
                }
            }

            foreach (DataRow row in defaultsFromDatabase.Tables[0].Rows)
            {
                if (row[SpColumnsColumnDef] != DBNull.Value)
                {
                    var dataType = row[SpColumnsTypeName].ToString().ToLower();
                    var columnName = row[SpColumnsColumnName].ToString();
                    string defaultValue = null;
                    switch (dataType)
                    {
                        case "bit":
                        case "tinyint":
                        case "smallint":
                        case "int":
                        case "bigint":
                            defaultValue = row[SpColumnsColumnDef].ToString()
                                   .Replace("(", String.Empty)
                                   .Replace(")", String.Empty);
                            break;
                        case "char":
                        case "nchar":
                        case "varchar":
                        case "nvarchar":
                            var literal = row[SpColumnsColumnDef].ToString().Trim('(', ')');
                            var firstQuoteLoc = literal.IndexOf('\'');
                            var lastQuoteLoc = literal.LastIndexOf('\'');
                            if (firstQuoteLoc >= 0 && firstQuoteLoc <= 1 && lastQuoteLoc > firstQuoteLoc && lastQuoteLoc == literal.Length - 1)
                            {
                                defaultValue = literal.Substring(firstQuoteLoc + 1, lastQuoteLoc - firstQuoteLoc - 1).Replace("''", "'");
                            }
                            break;
                    }
                    if (defaultValue != null)
                        dataSetToAddTableTo.Tables[tableName].Columns[columnName].DefaultValue = defaultValue;
                }
            }
        }

        /// <summary>
        /// Applies the filter to the select query.
        /// </summary>
        /// <param name="filterObject">The filter object to apply.</param>
        /// <param name="sqlQuery">The query to add the sort to.</param>
        private static void ApplyFilter(DataFilter filterObject, ref string sqlQuery)
        {
            try
            {
                // Only append when there is a where clause.
                if (!String.IsNullOrEmpty(filterObject.WhereClause))
                {
                    sqlQuery += " WHERE " + filterObject.WhereClause;
                }
            }
            catch (Exception objException)
            {
                objException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(objException)) throw;
            }
        }

        /// <summary>
        /// Applies the sort columns to the select query.
        /// </summary>
        /// <param name="sortInformation">The DataOrder class that contains the sort information.</param>
        /// <param name="sqlQuery">The query to add the sort to.</param>
        private static void ApplySortOrder(DataOrder sortInformation, ref string sqlQuery)
        {
            try
            {
                // Only append when there is an order by statement.
                if (!String.IsNullOrEmpty(sortInformation.OrderByStatement))
                {
                    sqlQuery += " " + sortInformation.OrderByStatement;
                }
            }
            catch (Exception objException)
            {
                objException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(objException)) throw;
            }
        }

        /// <summary>
        /// Builds the filter for the child relationship tables.
        /// </summary>
        /// <param name="relatedTable">The base DataTable object.</param>
        /// <param name="mainDataRows">The DataRowCollection of the base DataTable.</param>
        /// <param name="primaryKeyColumn">The name of the key column on the base table</param>
        /// <returns>A DataFilter object that identifies the child records tied to the base records.</returns>
        private static DataFilter BuildFilterForRelatedData(DBTableInfo relatedTable, DataRowCollection mainDataRows, string primaryKeyColumn)
        {
            DataFilter childFilter = new DataFilter();
            try
            {
                List<string> primaryValues = new List<string>();
                bool atLeastOneValue = false;
                if (mainDataRows.Count > 0)
                {
                    foreach (DataRow dataRow in mainDataRows)
                    {
                        if (!dataRow[primaryKeyColumn].Equals(DBNull.Value))
                        {
                            atLeastOneValue = true;
                            string tempValue = dataRow[primaryKeyColumn].ToString();
                            if (!primaryValues.Contains(tempValue))
                            {
                                primaryValues.Add(tempValue);
                            }
                        }
                    }
                    string fkLookupValue = !atLeastOneValue ? "NULL" : String.Join(",", primaryValues);
                    var filterQuery = $"[{primaryKeyColumn}] IN ({fkLookupValue})";
                    childFilter = new DataFilter(relatedTable.TableName, filterQuery);
                }
            }
            catch (Exception objException)
            {
                objException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(objException)) throw;
            }
            return childFilter;
        }

        /// <summary>
        /// Builds a DataRelation object.
        /// </summary>
        /// <param name="relationObject">The DBRelation object to build the DataRelation for.</param>
        /// <param name="currentDataSet">The DataSet used to build the DataRelation.</param>
        /// <returns>A DataRelation object.</returns>
        public static DataRelation BuildDataRelation(DBRelation relationObject, ref DataSet currentDataSet)
        {
            DataRelation newRelationship = null;
            try
            {
                string relationTableName;
                string relationColumnName;
                string relatedTableName;
                string relatedColumnName;
                DBRelation.Relationship relationType = relationObject.TypeOfRelationship;
                if (relationType == DBRelation.Relationship.ManyToOne)
                {
                    relationTableName = relationObject.RelatedTable.TableName;
                    relationColumnName = relationObject.ForeignKeyColumn;
                    relatedTableName = relationObject.BaseTable.TableName;
                    relatedColumnName = relationObject.PrimaryKeyColumn;
                }
                else
                {
                    relationTableName = relationObject.BaseTable.TableName;
                    relationColumnName = relationObject.PrimaryKeyColumn;
                    relatedTableName = relationObject.RelatedTable.TableName;
                    relatedColumnName = relationObject.ForeignKeyColumn;
                }
                newRelationship = new DataRelation(relatedTableName + "Relation", currentDataSet.Tables[relationTableName].Columns[relationColumnName], currentDataSet.Tables[relatedTableName].Columns[relatedColumnName], relationObject.EnforceConstraints);
                // This snippet builds the calling ForeignKey constraints in the DataSets as DataRelation objects.
                if (relationObject.EnforceConstraints)
                {
                    var fkConstraint = new ForeignKeyConstraint(currentDataSet.Tables[relationTableName].Columns[relationColumnName], currentDataSet.Tables[relatedTableName].Columns[relatedColumnName])
                    {
                        DeleteRule = relationObject.EnforceCascadeDeletes ? Rule.Cascade : Rule.None,
                        UpdateRule = relationObject.EnforceCascadeUpdates ? Rule.Cascade : Rule.None
                    };
                }
            }
            catch (Exception objException)
            {
                objException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(objException)) throw;
            }
            return newRelationship;
        }

        /// <summary>
        /// Gets the relationship object from the database based on the used table.
        /// </summary>
        /// <param name="relationSet">The DBRelationSet to parse.</param>
        /// <param name="tableName">The table to find.</param>
        /// <param name="tableInformation">The DBTableInfo object to be returned.</param>
        private static void GetTableInformation(DBRelationSet relationSet, string tableName, out DBTableInfo tableInformation)
        {
            tableInformation = null;
            try
            {
                if (relationSet.Count == 0) throw new ArgumentOutOfRangeException("relationSet", relationSet.Count, Properties.Resources.EmptyRelationset);
                if (String.IsNullOrEmpty(tableName)) throw new ArgumentOutOfRangeException("tableName", tableName, Properties.Resources.ArgumentEmpty);

                // Loop through the relations to see if the table exists.
                foreach (DBRelation dbRelationObject in relationSet)
                {
                    if (tableName == dbRelationObject.BaseTable.TableName)
                    {
                        tableInformation = dbRelationObject.BaseTable;
                        break;
                    }
                    else if (tableName == dbRelationObject.RelatedTable.TableName)
                    {
                        tableInformation = dbRelationObject.RelatedTable;
                        break;
                    }
                }
                if (tableInformation == null)
                {
                    throw new Exception(string.Format(Properties.Resources.UnknownTable, tableName));
                }
            }
            catch (Exception objException)
            {
                objException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(objException)) throw;
            }
        }

        /// <summary>
        /// Event designed to retrieve a key value if the client form needs to know about it.
        /// </summary>
        private void DataAdapterRowUpdated(object sender, SqlRowUpdatedEventArgs e)
        {
            try
            {
                // Save the current identity
                _identity = (decimal)e.Command.Connection.SelectIdentity();
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Event designed to log what cardholders are being updated and inserted.
        /// </summary>
        private static void DataAdapterRowUpdatedLogging(object sender, SqlRowUpdatedEventArgs e)
        {
            switch (e.StatementType)
            {
                case StatementType.Insert:
                    Cardholder.WriteToUserJournal(int.Parse(e.Row["CardHolder_ID"].ToString()), AppContext.One.Settings.Username, "Creation Started");
                    break;
                case StatementType.Update:
                    Cardholder.WriteToUserJournal(int.Parse(e.Row["CardHolder_ID"].ToString()), AppContext.One.Settings.Username, "Updated");
                    break;
            }
        }

        /// <summary>
        /// Event designed to log what cardholders are being deleted.
        /// </summary>
        private static void DataAdapterRowUpdatingLogging(object sender, SqlRowUpdatingEventArgs e)
        {
            switch (e.StatementType)
            {
                case StatementType.Delete:
                    Cardholder.WriteToUserJournal(int.Parse(e.Row["CardHolder_ID", DataRowVersion.Original].ToString()), AppContext.One.Settings.Username, "Creation Cancel");
                    break;
            }
        }
    }
}
//End namespace TelmeVan.Data
