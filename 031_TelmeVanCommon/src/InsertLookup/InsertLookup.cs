/*
 * Rebuilds an XML file of lookup definitions and makes sure the CardholderExt table has a matching
 * DES_ column for each lookup table. FixLookupSchema deletes any existing file, writes three fixed
 * definitions, then walks the lookup tables of the cardholders database. For each table it takes
 * the first data field and, if needed, adds a column named DES_ plus that field name to
 * CardholderExt, copying the field's SQL type. It then appends a Definition element for the table
 * to the file. Progress lines end in <br /> and accumulate in the message string.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Xml;
using TelmeVan.Common.AdvanceSearch;

namespace TelmeVan.Common.InsertLookup
{
    public class InsertLookup
    {
        readonly IAppContext _context;

        public InsertLookup(IAppContext context)
        {
            _context = context;
        }

        /// <summary>
        /// Performs the same rebuild but discards the progress text.
        /// </summary>
        public string FixLookupSchema(string filename)
        {
            string message = string.Empty;
            return FixLookupSchema(filename, out message);
        }

        [System.ComponentModel.Localizable(false)]
        public string FixLookupSchema(string filename, out string message)
        {
            Database db = new Database(_context.Settings.CardholdersDBConnStr);

            message = string.Empty;
            // The ServerCache and XML folders are created only when the target file lies under
            // ServerCache. Other locations rely on CreateDefaultInsertLookupFile, which creates
            // the file's own folder.
            string baseFolder = System.IO.Path.Combine(AppContext.CommonDataPath, "ServerCache");
            string cacheFolder = System.IO.Path.Combine(baseFolder, "XML");

            // ReSharper disable once StringStartsWithIsCultureSpecific
            if (filename.StartsWith(baseFolder))
            {
                if (!System.IO.Directory.Exists(baseFolder))
                {
                    System.IO.Directory.CreateDirectory(baseFolder);
                    message += string.Format("Created {0} folder<br />", baseFolder);
                }

                if (!System.IO.Directory.Exists(cacheFolder))
                {
                    System.IO.Directory.CreateDirectory(cacheFolder);
                    message += string.Format("Created {0} folder<br />", cacheFolder);
                }
            }

            // The file is always recreated from scratch, so definitions never pile up across runs.
            if (System.IO.File.Exists(filename))
                System.IO.File.Delete(filename);

            CreateDefaultInsertLookupFile(filename);
            message += string.Format("Created Base Lookup Table Entries In InsertLookup.xml<br />");

            // Departments, States and Provinces are left out here because the default file already
            // defines them.
            IEnumerable<TableEntry> lookupTable = db.Tables
                .Where(t => t.TableType == TableType.Lookup)
                .Where(t => t.TableName != "Departments")
                .Where(t => t.TableName != "States")
                .Where(t => t.TableName != "Provinces");

            foreach (TableEntry table in lookupTable)
            {
                // Only the first field of type Data is used; tables without one are skipped.
                FieldEntry fldEntry = table.Fields.FirstOrDefault(f => f.FieldType == FieldType.Data);

                if (fldEntry != null)
                {
                    // The column is added only when missing, so running again doesn't alter the
                    // table a second time.
                    if (!DesColumnExists(_context.Settings.CardholdersDBConnStr, fldEntry))
                    {
                        CreateDesColumn(fldEntry, ref message);
                    }

                    string lookupTableName = fldEntry.Table.TableName;
                    string lookupCoumnName = fldEntry.FieldName;
                    string extendedColumnName = DesColumnName(fldEntry);
                    string primaryKeyName = fldEntry.Table.PrimaryKey.FieldName;

                    // A table with data field Title and primary key Title_ID gets a Definition
                    // with ColumnName Title, CardHolderExtColName DES_Title and PrimaryKey
                    // Title_ID.
                    UpdateInsertLookup(filename, lookupTableName, lookupCoumnName, extendedColumnName, primaryKeyName, ref message);
                }
            }
            return filename;
        }

        [System.ComponentModel.Localizable(false)]
        static string DesColumnName(FieldEntry fieldDef)
        {
            // A field named Title gives DES_Title.
            return "DES_" + fieldDef.FieldName;
        }
        
        [System.ComponentModel.Localizable(false)]
        static bool DesColumnExists(string connectString, FieldEntry fieldDef)
        {
            using (SqlConnection scon = new SqlConnection(connectString))
            {
                scon.Open();
                // Returns true when any row comes back, meaning CardholderExt already has a column
                // of that name in the syscolumns and sysobjects catalog.
                using (SqlCommand cmd = new SqlCommand("SELECT c.Name FROM syscolumns C INNER JOIN sysobjects T ON C.id = T.id WHERE C.Name = @columnName AND T.Name = @tableName", scon))
                {
                    cmd.Parameters.AddWithValue("@columnName", DesColumnName(fieldDef));
                    cmd.Parameters.AddWithValue("@tableName", "CardholderExt");

                    using (SqlDataReader red = cmd.ExecuteReader())
                        return red.Read();
                }
            }
        }
      
        [System.ComponentModel.Localizable(false)]
        public void CreateDefaultInsertLookupFile(string filename)
        {
            try
            {
                string directoryName = System.IO.Path.GetDirectoryName(filename);

                if (!System.IO.Directory.Exists(directoryName))
                {
                    System.IO.Directory.CreateDirectory(directoryName);
                }

                XmlTextWriter c = new XmlTextWriter(filename, System.Text.Encoding.UTF8);

                c.Formatting = System.Xml.Formatting.Indented;
                c.WriteStartDocument();
                c.WriteStartElement("InsertLookup");

                c.WriteStartElement("Definition");
                c.WriteAttributeString("TableName", "Departments");
                c.WriteAttributeString("CardHolderExtColName", "DES_Dept");
                c.WriteAttributeString("ColumnName", "Dept_Name");
                c.WriteAttributeString("PrimaryKey", "Dept_ID");
                c.WriteEndElement();

                c.WriteStartElement("Definition");
                c.WriteAttributeString("TableName", "States");
                c.WriteAttributeString("CardHolderExtColName", "DES_State");
                c.WriteAttributeString("ColumnName", "State_Name");
                c.WriteAttributeString("PrimaryKey", "State_ID");
                c.WriteEndElement();

                c.WriteStartElement("Definition");
                c.WriteAttributeString("TableName", "Provinces");
                c.WriteAttributeString("CardHolderExtColName", "DES_Province");
                c.WriteAttributeString("ColumnName", "Province_Name");
                c.WriteAttributeString("PrimaryKey", "Province_ID");
                c.WriteEndElement();

                c.WriteEndDocument();

                // Write the XML to file and close the writer
                c.Close();
            }
            catch (Exception ex)
            {
                // Errors go to the context's exception handler and are rethrown only when it
                // returns true.
                if (_context.ExHandler.Handle(ex))
                    throw;
            }
        }

        [System.ComponentModel.Localizable(false)]
        void CreateDesColumn(FieldEntry fieldDef, ref string message)
        {
            string tableName = fieldDef.Table.TableName;
            string columnName = DesColumnName(fieldDef);
            using (SqlConnection scon = new SqlConnection(_context.Settings.CardholdersDBConnStr))
            {
                scon.Open();

                // The column is added as nullable, and any closing bracket in the name is doubled
                // so it stays one bracketed identifier. A source column typed varchar with prec 30
                // gives ALTER TABLE CardholderExt ADD [DES_Title] varchar(30) NULL.
                string sql = string.Format("ALTER TABLE CardholderExt ADD [{0}] {1} NULL",
                columnName.Replace("]", "]]"),
                ColumnTypeDescription(fieldDef));

                using (SqlCommand cmd = new SqlCommand(sql, scon))
                    cmd.ExecuteNonQuery();

                message += string.Format("Created Column {0} In CardholderExt For Lookup Table {1}<br />", columnName, tableName);
            }
        }

        [System.ComponentModel.Localizable(false)]
        public string ColumnTypeDescription(string tableName, string fieldName)
        {
            string result = string.Empty;

            using (SqlConnection scon = new SqlConnection(_context.Settings.CardholdersDBConnStr))
            {
                scon.Open();

                // Reads the type name and precision of the named column in a user table (xtype
                // 'U') from the system catalog tables.
                SqlCommand cmd = new SqlCommand("SELECT type.name,c.prec FROM syscolumns c INNER JOIN sysobjects t ON c.id = t.id INNER JOIN systypes type ON type.xusertype = c.xtype WHERE t.xtype='U' AND t.Name = @tableName AND c.Name = @columnName", scon);

                cmd.Parameters.AddWithValue("@tableName", tableName);
                cmd.Parameters.AddWithValue("@columnName", fieldName);

                using (SqlDataReader red = cmd.ExecuteReader())
                {
                    if (red.Read())
                    {
                        string typeName = red.GetString(0);
                        short typePrec = red.GetInt16(1);

                        // Length-bearing types get the precision in parentheses, so varchar with
                        // prec 30 gives varchar(30). Any other type, such as int, is returned by
                        // name alone. When no column matches, the result stays an empty string.
                        switch (typeName.ToLower())
                        {
                            case "binary":
                            case "char":
                            case "nchar":
                            case "nvarchar":
                            case "varbinary":
                            case "varchar":
                                result = string.Format("{0}({1})", typeName, typePrec);
                                break;
                            default:
                                result = typeName;
                                break;
                        }
                    }

                    red.Close();
                    red.Dispose();
                }
            }
            return result;
        }

        public string ColumnTypeDescription(FieldEntry fieldDef)
        {
            return this.ColumnTypeDescription(fieldDef.Table.TableName, fieldDef.FieldName);
        }

        /// <summary>
        /// Loads the whole file, appends one Definition under the root, and saves it back, so each
        /// call builds on the previous ones.
        /// </summary>
        static void UpdateInsertLookup(string filename, string lookupTableName, string lookupColumnName, string extendedColumnName, string primaryKeyName, ref string message)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(filename);

            XmlElement root = doc.CreateElement("Definition");

            XmlAttribute attr;

            attr = doc.CreateAttribute("TableName");
            attr.Value = lookupTableName;
            root.SetAttributeNode(attr);

            attr = doc.CreateAttribute("CardHolderExtColName");
            attr.Value = extendedColumnName;
            root.SetAttributeNode(attr);

            attr = doc.CreateAttribute("ColumnName");
            attr.Value = lookupColumnName;
            root.SetAttributeNode(attr);

            attr = doc.CreateAttribute("PrimaryKey");
            attr.Value = primaryKeyName;
            root.SetAttributeNode(attr);

            doc.DocumentElement.AppendChild(root);

            doc.Save(filename);
        }
    }
}   
