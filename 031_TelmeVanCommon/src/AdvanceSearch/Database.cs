/*
 * Reads the table list of a cardholder database into `TableEntry` objects when constructed, then
 * turns that list into XML column descriptions for search and report screens and into SQL text
 * joining the base, extended, related, keys, lookup and badge-type tables. The constructor runs
 * `ExtractSchema`, which fills the `_tables` list that every instance builder reads; those
 * builders return null while the list is empty. `CreateView` chains `CreateFullSelectStatement`
 * with a drop-and-create on the system database. `BuildSelectFieldList` decides per field what
 * each select list contains. The static helpers `ObjectExists` and `GetSupportedDataTypes` query
 * the server directly and do not use the loaded schema.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Xml.Linq;
using System.Data.SqlClient;
using System.ComponentModel;
using TelmeVan.Premisys;
using TelmeVan.Extensions;
using System.Linq;

namespace TelmeVan.Common.AdvanceSearch {
    public class Database {
        /// <summary>
        /// Replaced wholesale by `ExtractSchema`; the builders that call `First()` for the Base,
        /// Extended, Keys or BadgeType entry throw `InvalidOperationException` when the list has
        /// tables but none of that type.
        /// </summary>
        private List<TableEntry> _tables;
        private string _connectString;
        /// <summary>
        /// Passed to `TableEntry.SearchXMLElements` by both search builders, so changing it between
        /// calls changes the naming of later search XML.
        /// </summary>
        private bool _useAliasName = true;

        /// <summary>
        /// Falls back to the cardholders connection string held in the shared `AppContext.One`
        /// settings.
        /// </summary>
        public Database() : this(AppContext.One.Settings.CardholdersDBConnStr) { }
        public Database(string connectString) {
            _connectString = connectString;
            // Schema loading is eager: building a `Database` opens a connection and reads every
            // table, and any SQL failure surfaces as an exception from the constructor.
            ExtractSchema();
            UseAliasName = true;
        }

        public DataSet DatabaseSchema { get; set; }
        public List<TableEntry> Tables { get { return _tables; } }

        public bool UseAliasName {
            get { return _useAliasName; }
            set { _useAliasName = value; }
        }

        [Localizable(false)]
        public XDocument BuildXmlFromDataSet(DataSet dataset) {
            XDocument xmlDoc = new XDocument(new XDeclaration(Constants.Xml.Declaration.Version, Constants.Xml.Declaration.Encoding, Constants.Xml.Declaration.Standalone));
            XElement sizeElement = new XElement(Constants.Xml.Elements.columns);

            // Walks every column of every table in the dataset, in order, mapping the column's CLR
            // type to a category name. For example, an `Int32` column "Age" becomes a column
            // element with Name and DisplayName "Age" and ColumnType "Numeric", while a `Decimal`
            // column falls to the default case.
            foreach(DataTable table in dataset.Tables) {
                foreach(DataColumn col in table.Columns) {
                    string dataType = string.Empty;
                    switch(col.DataType.FullName) {
                        case "System.Int16":
                        case "System.Int32":
                        case "System.Int64": dataType = "Numeric";
                            break;
                        case "System.Boolean": dataType = "Boolean";
                            break;
                        case "System.DateTime": dataType = "Date";
                            break;
                        case "System.String": dataType = "String";
                            break;
                        case "System.Image": dataType = "Image";
                            break;
                        default: dataType = string.Empty; break;
                    }


                    // Columns whose type maps to no category are left out entirely rather than
                    // written with an empty type; same-named columns from different tables are
                    // each written, with no de-duplication.
                    if(dataType != string.Empty) {
                        XElement column = new XElement(Constants.Xml.Elements.column,
                            new XAttribute(Constants.Xml.Attributes.Name, col.ColumnName),
                            new XAttribute(Constants.Xml.Attributes.DisplayName, col.ColumnName),
                            new XAttribute(Constants.Xml.Attributes.ColumnType, dataType));
                        sizeElement.Add(column);
                    }
                }
            }

            // The single columns element is wrapped in the root element, giving root > columns >
            // column.
            xmlDoc.AddFirst(new XElement(Constants.Xml.Elements.root, sizeElement));

            return xmlDoc;
        }

        [Localizable(false)]
        public List<XElement> SearchXmlElemets(bool hideUnusedColumns, List<TableType> tablesToInclude) {
            // Returns null when no schema tables were loaded, but an empty list when tables exist
            // and none qualify; callers must handle both.
            List<XElement> xlist = new List<XElement>();
            if (_tables.Count > 0) {
                foreach (var table in _tables) {
                    // A null `tablesToInclude` matches no table, so the result is an empty list
                    // rather than every table.
                    if (tablesToInclude != null && tablesToInclude.Contains(table.TableType)) {
                        List<XElement> xmlList = table.SearchXMLElements(_useAliasName, hideUnusedColumns);
                        foreach (XElement xmlElement in xmlList) {
                            // Drops any element whose first attribute value contains CARDHOLDER_ID
                            // in any letter case, so the result depends on which attribute
                            // `TableEntry.SearchXMLElements` writes first.
                            if (!xmlElement.FirstAttribute.Value.ToUpper().Contains("CARDHOLDER_ID")) {
                                xlist.Add(xmlElement);
                            }
                        }
                    }
                }

                return xlist;
            }

            return null;
        }

        [Localizable(false)]
        public XDocument SearchXml(XmlSearchMode searchMode, bool hideUnusedColumns, bool isComingFromMobileRest = false) {
            // Unlike `SearchXmlElemets`, this includes every loaded table without filtering by
            // table type, and it returns null when the schema is empty.
            if(_tables.Count > 0) {
                XDocument xmlDoc = new XDocument(new XDeclaration(Constants.Xml.Declaration.Version, Constants.Xml.Declaration.Encoding, Constants.Xml.Declaration.Standalone));
                XElement columnsXml = new XElement(Constants.Xml.Elements.columns);

                foreach(TableEntry table in _tables) {
                    List<XElement> xmlList = table.SearchXMLElements(_useAliasName, hideUnusedColumns);
                    foreach(XElement xmlElement in xmlList) {
                        columnsXml.Add(xmlElement);
                    }
                }

                string cardIsActiveColumnName = string.Empty;
                // The IsActive column needs a different name per mode: `RawSelect` gets the full
                // function-call expression because raw SQL has no alias for it, while
                // `DynamicView` and any other value use CardIsActive, the alias
                // `CreateFullSelectStatement` emits when `CreateView` asks for it.
                switch(searchMode) {
                    case XmlSearchMode.RawSelect:
                        cardIsActiveColumnName = "Premisys.dbo.CardActiveFlag(Cardholders.dbo.Cardholder_Card.Card_Number)";
                        break;
                    case XmlSearchMode.DynamicView:
                    default: cardIsActiveColumnName = "CardIsActive";
                        break;
                }

                // Appended after all table columns, so it always follows them in document order;
                // it is tied to Cardholder_Card through `Card_Number`.
                XElement cardactiveColumnXml = new XElement(Constants.Xml.Elements.column,
                    new XAttribute(Constants.Xml.Attributes.Name, cardIsActiveColumnName),
                     new XAttribute(Constants.Xml.Attributes.DisplayName, "Cardholder_Card.IsActive"),
                    new XAttribute(Constants.Xml.Attributes.ColumnType, "Boolean"),
                    new XAttribute(Constants.Xml.Attributes.DatabaseName, "Cardholders"),
                    new XAttribute(Constants.Xml.Attributes.Owner, "dbo"),
                    new XAttribute(Constants.Xml.Attributes.TableName, "Cardholder_Card"),
                    new XAttribute(Constants.Xml.Attributes.NullableColumnName, "Card_Number"));
                columnsXml.Add(cardactiveColumnXml);
                // The mobile REST path adds the last-access columns unconditionally; every other
                // caller gets them only when the application context reports the feature enabled.
                if (isComingFromMobileRest)
                {
                    AddLastAccessGrantedfields(columnsXml);
                }
                else
                {
                    if (AppContext.One == null)
                    {
                        AppContext.One.Initialize();
                    }

                    // When the context is missing or the flag is off, the search XML ends with the
                    // IsActive column.
                    if (AppContext.One != null && AppContext.One.IsLastAccessGrantedEnabled)
                    {
                        AddLastAccessGrantedfields(columnsXml);
                    }
                }

                xmlDoc.AddFirst(new XElement(Constants.Xml.Elements.root, columnsXml));
                return xmlDoc;

            }

            return null;
        }

        [Localizable(false)]
        private static void AddLastAccessGrantedfields(XElement columnsXml)
        {
            // Appends three descriptors in a fixed order: time as "DateTime", door name as
            // "String" and door id as "Numeric". All point at the PremiSys dbo Card table with
            // `Card_Number` as the nullable key. Their names match the three Card columns that
            // `CreateFullSelectStatement` always selects last.
            string lastGranteTime = "LastAccessGranted_Time";
            XElement cardactiveColumnXml1 = new XElement(Constants.Xml.Elements.column,
                new XAttribute(Constants.Xml.Attributes.Name, lastGranteTime),
                 new XAttribute(Constants.Xml.Attributes.DisplayName, "Card.LastAccessGranted_DateTime"),
                new XAttribute(Constants.Xml.Attributes.ColumnType, "DateTime"),
                new XAttribute(Constants.Xml.Attributes.DatabaseName, "PremiSys"),
                new XAttribute(Constants.Xml.Attributes.Owner, "dbo"),
                new XAttribute(Constants.Xml.Attributes.TableName, "Card"),
                new XAttribute(Constants.Xml.Attributes.NullableColumnName, "Card_Number"));
            columnsXml.Add(cardactiveColumnXml1);

            string sourceName = "LastAccessGranted_SourceName";
            XElement cardactiveColumnXml2 = new XElement(Constants.Xml.Elements.column,
                new XAttribute(Constants.Xml.Attributes.Name, sourceName),
                 new XAttribute(Constants.Xml.Attributes.DisplayName, "Card.LastAccessGranted_Door"),
                new XAttribute(Constants.Xml.Attributes.ColumnType, "String"),
                new XAttribute(Constants.Xml.Attributes.DatabaseName, "PremiSys"),
                new XAttribute(Constants.Xml.Attributes.Owner, "dbo"),
                new XAttribute(Constants.Xml.Attributes.TableName, "Card"),
                new XAttribute(Constants.Xml.Attributes.NullableColumnName, "Card_Number"));
            columnsXml.Add(cardactiveColumnXml2);

            string sourceId = "LastAccessGranted_SourceID";
            XElement cardactiveColumnXml3 = new XElement(Constants.Xml.Elements.column,
                new XAttribute(Constants.Xml.Attributes.Name, sourceId),
                 new XAttribute(Constants.Xml.Attributes.DisplayName, "Card.LastAccessGranted_Door_ID"),
                new XAttribute(Constants.Xml.Attributes.ColumnType, "Numeric"),
                new XAttribute(Constants.Xml.Attributes.DatabaseName, "PremiSys"),
                new XAttribute(Constants.Xml.Attributes.Owner, "dbo"),
                new XAttribute(Constants.Xml.Attributes.TableName, "Card"),
                new XAttribute(Constants.Xml.Attributes.NullableColumnName, "Card_Number"));
            columnsXml.Add(cardactiveColumnXml3);
        }

        [Localizable(false)]
        public XDocument ReportXml {
            get {
                // The report XML is rebuilt from `_tables` on every property read, and it is null
                // while the schema is empty.
                if(_tables.Count > 0) {
                    XDocument xmlDoc = new XDocument(new XDeclaration(Constants.Xml.Declaration.Version, Constants.Xml.Declaration.Encoding, Constants.Xml.Declaration.Standalone));
                    XElement columnsXml = new XElement(Constants.Xml.Elements.columns);

                    foreach(TableEntry table in _tables) {
                        // Report descriptors come from `TableEntry.ReportXMLElements`, which takes
                        // no alias or hide flags, unlike the search path.
                        List<XElement> xmlList = table.ReportXMLElements();
                        foreach(XElement xmlElement in xmlList) {
                            columnsXml.Add(xmlElement);
                        }
                    }

                    // Adds a fixed CardIsActive report column that is shown and searchable, with
                    // no type or option list, and cannot be edited, sorted or merged.
                    XElement cardactiveColumnXml = new XElement(Constants.Xml.Elements.column,
                        new XAttribute(Constants.Xml.Attributes.Name, "CardIsActive"),
                        new XAttribute(Constants.Xml.Attributes.DisplayName, "Card Is Active"),
                        new XAttribute(Constants.Xml.Attributes.ColumnType, string.Empty),
                        new XAttribute(Constants.Xml.Attributes.OptionList, string.Empty),
                        new XAttribute(Constants.Xml.Attributes.Show, Constants.Xml.Values.Yes),
                        new XAttribute(Constants.Xml.Attributes.MustShow, Constants.Xml.Values.No),
                        new XAttribute(Constants.Xml.Attributes.MustHide, Constants.Xml.Values.No),
                        new XAttribute(Constants.Xml.Attributes.Width, Constants.Xml.Values.DefaultWidth),
                        new XAttribute(Constants.Xml.Attributes.TextAlignment, Constants.Xml.Values.DefaultAlign),
                        new XAttribute(Constants.Xml.Attributes.Editing, Constants.Xml.Values.No),
                        new XAttribute(Constants.Xml.Attributes.Sorting, Constants.Xml.Values.No),
                        new XAttribute(Constants.Xml.Attributes.Resizing, Constants.Xml.Values.Yes),
                        new XAttribute(Constants.Xml.Attributes.Merging, Constants.Xml.Values.No),
                        new XAttribute(Constants.Xml.Attributes.Format, string.Empty),
                        new XAttribute(Constants.Xml.Attributes.ForSearch, Constants.Xml.Values.Yes),
                        new XAttribute(Constants.Xml.Attributes.ForGrid, Constants.Xml.Values.Yes));
                    columnsXml.Add(cardactiveColumnXml);

                    xmlDoc.AddFirst(new XElement(Constants.Xml.Elements.root, columnsXml));
                    return xmlDoc;

                }

                return null;
            }
        }

        /// <summary>
        /// Produces a minimal query that selects only the base table's primary key, aliased to its
        /// bare field name, plus the full join chain. It returns null, with both out values empty,
        /// when no tables are loaded.
        /// </summary>
        public string CreateSelectStatement(out string selectClause, out string fromClause) {
            selectClause = string.Empty;
            fromClause = string.Empty;

            if(_tables.Count > 0) {
                StringBuilder selectStatement = new StringBuilder();
                StringBuilder fromStatement = new StringBuilder();

                selectStatement.Append(Constants.Strings.Select);
                fromStatement.Append(Constants.Strings.From);
                
                // Find the base table and an obtain its primary key.
                TableEntry baseTable = _tables.Where(t => t.TableType == TableType.Base).First();
                selectStatement.Append(baseTable.PrimaryKey.QualifiedFieldName(true));
                selectStatement.Append(Constants.Strings.As);
                selectStatement.Append(baseTable.PrimaryKey.FieldName.Encapsulate());
                // Tables are named without database or owner here, unlike the `includeOwner` path
                // of `CreateFullSelectStatement`.
                fromStatement.Append(baseTable.TableName.Encapsulate());

                // Join the extended data table.
                fromStatement.Append(Constants.Strings.CardholderExtJoin);

                // Join related data tables.
                IEnumerable<TableEntry> relatedTables = _tables.Where(t => t.TableType == TableType.Related);
                // Each related table is left-joined on CardHolder_ID against the literal name
                // Cardholders, not against `baseTable.TableName`.
                foreach(TableEntry relatedTable in relatedTables) {
                    fromStatement.Append(Constants.Strings.LeftJoin);
                    fromStatement.Append(relatedTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.On);
                    fromStatement.Append("Cardholders");
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append("CardHolder_ID");
                    fromStatement.Append(Constants.Strings.Equal);
                    fromStatement.Append(relatedTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append("CardHolder_ID");
                }

                // Join the keys table.
                fromStatement.Append(Constants.Strings.CardholderKeysJoin);

                // Join the lookup tables.
                IEnumerable<TableEntry> lookupTables = _tables.Where(t => t.TableType == TableType.Lookup);
                // Lookup joins reference CardholderKeys, so they must come after the keys join
                // appended above; moving them earlier would produce an unresolved table name in
                // the FROM text.
                foreach(TableEntry lookupTable in lookupTables) {
                    fromStatement.Append(Constants.Strings.LeftJoin);
                    fromStatement.Append(lookupTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.On);
                    fromStatement.Append("CardholderKeys");
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.PrimaryKey.FieldName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Equal);
                    fromStatement.Append(lookupTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.PrimaryKey.FieldName.Encapsulate());
                }

                // Join the badge type table.
                fromStatement.Append(Constants.Strings.BadgeTypeJoin);
                TableEntry badgeTypeTable = _tables.Where(t => t.TableType == TableType.BadgeType).First();
                // The out values and the return text are built from the same builders, so the
                // result is always the select text followed directly by the from text.
                selectClause = selectStatement.ToString();
                fromClause = fromStatement.ToString();

                return selectStatement.ToString() + fromStatement.ToString();
            }

            return null;
        }

        /// <summary>
        /// Convenience overload that leaves the CardIsActive expression out of the select list.
        /// </summary>
        public string CreateFullSelectStatement(out string selectClause, out string fromClause, bool includeOwner, bool includeBlobs, List<string> specifycolumns) {
            return CreateFullSelectStatement(out selectClause, out fromClause, includeOwner, includeBlobs, specifycolumns, false);
        }

        [Localizable(false)]
        public string CreateFullSelectStatement(out string selectClause, out string fromClause, bool includeOwner, bool includeBlobs, List<string> specifycolumns, bool includeCardIsActive) {
            selectClause = string.Empty;
            fromClause = string.Empty;

            if(_tables.Count > 0) {
                StringBuilder selectStatement = new StringBuilder();
                StringBuilder fromStatement = new StringBuilder();

                selectStatement.Append(Constants.Strings.Select);
                fromStatement.Append(Constants.Strings.From);

                TableEntry baseTable = _tables.Where(t => t.TableType == TableType.Base).First();
                // The base table's field list includes its primary key, while the extended table's
                // list (next call) excludes it.
                selectStatement.Append(BuildSelectFieldList(baseTable, true, includeOwner, includeBlobs, specifycolumns));
                if(includeOwner) {
                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(baseTable.ObjectOwner.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                }
                fromStatement.Append(baseTable.TableName.Encapsulate());

                TableEntry extendedTable = _tables.Where(t => t.TableType == TableType.Extended).First();
                // The extended table's columns are selected here, but its join comes from the
                // fixed `CardholderExtJoin` text rather than from the table entry.
                selectStatement.Append(BuildSelectFieldList(extendedTable, includeOwner, includeBlobs, specifycolumns));

                // Join the extended data table.
                fromStatement.Append(Constants.Strings.CardholderExtJoin);

                IEnumerable<TableEntry> relatedTables = _tables.Where(t => t.TableType == TableType.Related);
                // The card-number cast column is added only when no column filter is given, so
                // filtered selects never contain it.
                if(specifycolumns == null) {
                    selectStatement.Append(Constants.Strings.CastReportCardNumber);
                }
                foreach(TableEntry relatedTable in relatedTables) {
                    selectStatement.Append(BuildSelectFieldList(relatedTable, includeOwner, includeBlobs, specifycolumns));
                    fromStatement.Append(Constants.Strings.LeftJoin);
                    if(includeOwner) {
                        fromStatement.Append("Cardholders".Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                        fromStatement.Append(relatedTable.ObjectOwner.Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                    }
                    fromStatement.Append(relatedTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.On);
                    // With owners, the left side of the ON clause always uses the dbo constant for
                    // Cardholders, while the joined table uses its own `ObjectOwner`.
                    if(includeOwner) {
                        fromStatement.Append("Cardholders".Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                        fromStatement.Append(Constants.Strings.Dbo.Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                    }
                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append("CardHolder_ID".Encapsulate());
                    fromStatement.Append(Constants.Strings.Equal);
                    if(includeOwner) {
                        fromStatement.Append("Cardholders".Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                        fromStatement.Append(relatedTable.ObjectOwner.Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                    }
                    fromStatement.Append(relatedTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append("CardHolder_ID".Encapsulate());
                }

                TableEntry keysTable = _tables.Where(t => t.TableType == TableType.Keys).First();
                // The keys table always passes a null column filter, so its fields, primary key
                // included, are selected even when `specifycolumns` names none of them; only the
                // blob rule still applies.
                selectStatement.Append(BuildSelectFieldList(keysTable, true, includeOwner, includeBlobs, null));
                fromStatement.Append(Constants.Strings.CardholderKeysJoin);

                IEnumerable<TableEntry> lookupTables = _tables.Where(t => t.TableType == TableType.Lookup);
                foreach(TableEntry lookupTable in lookupTables) {
                    // Lookup tables include their primary key in the select list, and their join
                    // matches that key against the same-named column of CardholderKeys.
                    selectStatement.Append(BuildSelectFieldList(lookupTable, true, includeOwner, includeBlobs, specifycolumns));
                    fromStatement.Append(Constants.Strings.LeftJoin);
                    if(includeOwner) {
                        fromStatement.Append("Cardholders".Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                        fromStatement.Append(lookupTable.ObjectOwner.Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                    }
                    fromStatement.Append(lookupTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.On);
                    if(includeOwner) {
                        fromStatement.Append("Cardholders".Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                        fromStatement.Append(Constants.Strings.Dbo.Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                    }
                    fromStatement.Append("CardholderKeys".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.PrimaryKey.FieldName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Equal);
                    if(includeOwner) {
                        fromStatement.Append("Cardholders".Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                        fromStatement.Append(lookupTable.ObjectOwner.Encapsulate());
                        fromStatement.Append(Constants.Strings.Period);
                    }
                    fromStatement.Append(lookupTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.PrimaryKey.FieldName.Encapsulate());
                }

                fromStatement.Append(Constants.Strings.BadgeTypeJoin);
                TableEntry badgeTypeTable = _tables.Where(t => t.TableType == TableType.BadgeType).First();
                // The badge-type table joins through the fixed `BadgeTypeJoin` text, and its
                // fields are added without the primary key.
                selectStatement.Append(BuildSelectFieldList(badgeTypeTable, includeOwner, includeBlobs, specifycolumns));

                if(includeCardIsActive) {
                    // The expression is aliased CardIsActive; `SearchXml` in `DynamicView` mode
                    // refers to the view column by that alias.
                    selectStatement.Append("Premisys.dbo.CardActiveFlag(Cardholders.dbo.Cardholder_Card.Card_Number) as CardIsActive, ");                   
                }

                // The PremiSys Card join and the three last-access columns are appended regardless
                // of `specifycolumns` or any flag, so every full select depends on that table
                // existing.
                fromStatement.Append(" LEFT OUTER JOIN [PremiSys].[dbo].Card ");
                fromStatement.Append(" ON [Cardholders].[dbo].[Cardholder_Card].Card_Number=[PremiSys].[dbo].Card.Card_Number ");
                selectStatement.Append(" [Premisys].[dbo].[Card].LastAccessGranted_Time, ");
                selectStatement.Append(" [Premisys].[dbo].[Card].LastAccessGranted_SourceID, ");
                selectStatement.Append(" [Premisys].[dbo].[Card].LastAccessGranted_SourceName ");

                if (selectStatement.ToString().EndsWith(Constants.Strings.Comma)) selectStatement.Remove(selectStatement.Length - 1, 1);
                selectClause = selectStatement.ToString();
                fromClause = fromStatement.ToString();
                return selectStatement.ToString() + fromStatement.ToString();
            }

            return null;
        }

        public string CreateFullFromClause() {
            // Produces only the FROM part, always owner-qualified like `CreateFullSelectStatement`
            // with `includeOwner`, and null when no tables are loaded.
            if(_tables.Count > 0) {
                StringBuilder fromStatement = new StringBuilder();

                fromStatement.Append(Constants.Strings.From);

                TableEntry baseTable = _tables.Where(t => t.TableType == TableType.Base).First();
                fromStatement.Append("Cardholders".Encapsulate());
                fromStatement.Append(Constants.Strings.Period);
                fromStatement.Append(baseTable.ObjectOwner.Encapsulate());
                fromStatement.Append(Constants.Strings.Period);
                fromStatement.Append(baseTable.TableName.Encapsulate());

                // Join the extended data table.
                fromStatement.Append(Constants.Strings.CardholderExtJoin);

                IEnumerable<TableEntry> relatedTables = _tables.Where(t => t.TableType == TableType.Related);
                foreach(TableEntry relatedTable in relatedTables) {
                    fromStatement.Append(Constants.Strings.LeftJoin);
                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(relatedTable.ObjectOwner.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(relatedTable.TableName.Encapsulate());

                    fromStatement.Append(Constants.Strings.On);

                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(Constants.Strings.Dbo.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append("CardHolder_ID".Encapsulate());
                    fromStatement.Append(Constants.Strings.Equal);

                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(relatedTable.ObjectOwner.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(relatedTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append("CardHolder_ID".Encapsulate());

                    // The PremiSys card join is placed directly after the Cardholder_Card join,
                    // matched by name ignoring case, so it can refer to that table. With no such
                    // related table, no card join is added at all.
                    if(string.Equals(relatedTable.TableName, "Cardholder_Card", StringComparison.OrdinalIgnoreCase)) {
                        fromStatement.Append(Constants.Strings.PremiSysCardLeftJoin);
                    }
                }

                fromStatement.Append(Constants.Strings.CardholderKeysJoin);
                IEnumerable<TableEntry> lookupTables = _tables.Where(t => t.TableType == TableType.Lookup);
                foreach(TableEntry lookupTable in lookupTables) {
                    fromStatement.Append(Constants.Strings.LeftJoin);
                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.ObjectOwner.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.On);
                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(Constants.Strings.Dbo.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append("CardholderKeys".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.PrimaryKey.FieldName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Equal);
                    fromStatement.Append("Cardholders".Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.ObjectOwner.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.TableName.Encapsulate());
                    fromStatement.Append(Constants.Strings.Period);
                    fromStatement.Append(lookupTable.PrimaryKey.FieldName.Encapsulate());
                }

                // This clause has no trailing fixed Card join, unlike `CreateFullSelectStatement`.
                fromStatement.Append(Constants.Strings.BadgeTypeJoin);

                return fromStatement.ToString();
            }

            return null;
        }

        [Localizable(false)]
        public static string ReplaceSelect(string originaltext, string replacetext) {
            string replacedText = string.Empty;

            replacedText = originaltext.Replace("SELECT", replacetext);

            return replacedText;
        }

        [Localizable(false)]
        public void CreateView(string viewName, string whereClause) {
            string selectClause = string.Empty;
            string fromClause = string.Empty;

            try
            {
                // The existence check makes the drop a no-op for a new view name, so the create
                // runs either way.
                string dropStatement = string.Format("If Exists( select * from sysobjects where id = object_id('{0}')) DROP VIEW {0}", viewName);
                string selectStatement = CreateFullSelectStatement(out selectClause, out fromClause, true, true, null, true);
                string createViewStatement = string.Format("CREATE VIEW {0} AS {1} {2}", viewName, selectStatement, whereClause);

                using(PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                    // The drop runs before the create, so if the create then fails, the old view
                    // is already gone.
                    db.ExecuteCommand(dropStatement);
                    db.ExecuteCommand(createViewStatement);
                }
            } catch(Exception e) {
                // Failures go to the application exception handler and are rethrown only when it
                // returns true; otherwise `CreateView` returns normally with the view possibly
                // missing.
                if(AppContext.One.ExHandler.Handle(e)) {
                    throw;
                }
            }
        }

        /// <summary>
        /// Overload that never includes the table's primary key; the Cardholder_Card `Card_Number`
        /// exception in the main overload still applies.
        /// </summary>
        private static string BuildSelectFieldList(TableEntry tbl, bool bincludeOwnder, bool bincludeBlobs, List<string> specifycolumns) {
            return BuildSelectFieldList(tbl, false, bincludeOwnder, bincludeBlobs, specifycolumns);
        }

        [Localizable(false)]
        private static string BuildSelectFieldList(TableEntry tbl, bool includePrimaryKey, bool bincludeOwnder, bool includeBlobs, List<string> specifycolumns) {
            StringBuilder selectClause = new StringBuilder();
            bool skipFieldName = false;
            foreach(FieldEntry fld in tbl.Fields) {
                skipFieldName = false;
                // Image fields are skipped unless blobs are requested, but the column-list check
                // below overwrites this flag, so an image field named in the list is selected even
                // with `includeBlobs` false.
                if(fld.DataType == DataType.Image && !includeBlobs) {
                    skipFieldName = true;
                }

                // Matching compares uppercased "TableName.FieldName" with each uppercased entry.
                // For example, "cardholder.last_name" selects field Last_Name of table Cardholder,
                // and a non-null empty list selects nothing.
                if(specifycolumns != null) {
                    if(!specifycolumns.Exists((string entryinlist) => { return entryinlist.ToUpper() == (tbl.TableName + "." + fld.FieldName).ToUpper(); })) {
                        skipFieldName = true;
                    } else {
                        skipFieldName = false;
                    }
                }
                if(!skipFieldName) {
                    // Only data fields pass, plus primary keys when `includePrimaryKey` is set;
                    // other field types are dropped.
                    if(fld.FieldType == FieldType.Data || (fld.FieldType == FieldType.PrimaryKey && includePrimaryKey)) {
                        selectClause.Append(fld.QualifiedFieldName(true, bincludeOwnder));
                        selectClause.Append(Constants.Strings.As);
                        selectClause.Append(Constants.Strings.BracketLeft);
                        selectClause.Append(fld.AliasedName());
                        selectClause.Append(Constants.Strings.BracketRight);
                        selectClause.Append(Constants.Strings.Comma);
                    } else if ((tbl.TableName.ToUpper() == "Cardholder_Card".ToUpper()) && (fld.FieldName.ToUpper() == "Card_Number".ToUpper())) {
                        selectClause.Append(fld.QualifiedFieldName(true, bincludeOwnder));
                        selectClause.Append(Constants.Strings.As);
                        selectClause.Append(Constants.Strings.BracketLeft);
                        selectClause.Append(fld.AliasedName());
                        selectClause.Append(Constants.Strings.BracketRight);
                        selectClause.Append(Constants.Strings.Comma);
                    }
                }
            }

            return selectClause.ToString();
        }

        [Localizable(false)]
        public static bool ObjectExists(string connectionString, string objectName) {
            bool exists = false;
            using(SqlConnection cn = new SqlConnection(connectionString)) {
                cn.Open();
                string cmdTxtcs = "SELECT COUNT(*) FROM sysobjects WHERE name= @objectName";
                using(SqlCommand cmdcs = new SqlCommand(cmdTxtcs, cn)) {
                    cmdcs.CommandType = CommandType.Text;
                    cmdcs.Parameters.AddWithValue("@objectName", objectName);
                    // The scalar result is converted through its text form, so the count is read
                    // regardless of the numeric type the driver returns.
                    if(int.Parse(cmdcs.ExecuteScalar().ToString()) == 0) {
                        exists = false;
                    } else {
                        exists = true;
                    }
                }

                cn.Close();
            }

            return exists;
        }

        [Localizable(false)]
        public void ExtractSchema() {
            // Any earlier table list is discarded first, so calling this again reloads the schema
            // rather than appending to it.
            _tables = new List<TableEntry>();

            using(SqlConnection cn = new SqlConnection(_connectString)) {
                cn.Open();

                using(SqlCommand cmd = new SqlCommand("sp_tables", cn)) {
                    // `sp_tables` takes table types as a quoted, comma-separated list, which is
                    // why the value carries its own single quotes.
                    cmd.Parameters.AddWithValue("@table_type", "'table'");
                    cmd.CommandType = CommandType.StoredProcedure;
                    // Keyed by table name, so two tables with the same name under different owners
                    // make `Add` throw `ArgumentException`.
                    Dictionary<string, string> tableWhitelist = new Dictionary<string, string>();

                    using(SqlDataReader rdr = cmd.ExecuteReader()) {
                        int tableNameOrdinal = rdr.GetOrdinal("table_name");
                        int tableOwnerOrdinal = rdr.GetOrdinal("table_owner");

                        while(rdr.Read()) {
                            tableWhitelist.Add(rdr.GetString(tableNameOrdinal), rdr.GetString(tableOwnerOrdinal));
                        }

                        // All rows are read and the reader is closed before any `TableEntry` is
                        // built, because each entry receives the same open connection and one
                        // connection can serve only one open reader by default.
                        rdr.Close();
                        rdr.Dispose();
                    }

                    // Excluded names are uppercased and split on commas, and each table name is
                    // uppercased before lookup, so the exclusion ignores letter case.
                    List<string> tableBlacklist = "_Cardholder,dtProperties,Properties,Photo,PhotoType,Installshield,sysdiagrams,UserJournalCardholders,trace_xe_action_map,trace_xe_event_map".ToUpper().Split(",".ToCharArray()).ToList();
                    foreach(var tableEntity in tableWhitelist) {
                        if(!tableBlacklist.Contains(tableEntity.Key.ToUpper())) {
                            // Each `TableEntry` keeps the owner reported by `sp_tables`, which
                            // later supplies `ObjectOwner` in owner-qualified SQL.
                            _tables.Add(new TableEntry(cn, tableEntity.Key, tableEntity.Value));
                        }
                    }
                }
            }
        }

        public static List<string> GetSupportedDataTypes() {
            using (SqlConnection dbConnection = new SqlConnection(AppContext.One.Settings.CardholdersDBConnStr)) {
                // Strips the product name from the version banner, trims it and keeps four
                // characters. For example, a banner whose remainder starts with "2000 -" yields
                // "2000", selecting the older catalog query.
                string dbVersionSuffix = (string) dbConnection.ExecuteScalar("SELECT LEFT(LTRIM(REPLACE(@@VERSION,'Microsoft SQL Server','')),4)");
                string dataTypesQuery = dbVersionSuffix.Equals("2000") ? @"SELECT name FROM sys.systypes" : "SELECT name FROM sys.types";

                List<string> databaseSchemaTypes = new List<string>();
                using (SqlCommand cmd = new SqlCommand(dataTypesQuery, dbConnection)) {
                    using (SqlDataReader reader = cmd.ExecuteReader()) {
                        while(reader.Read()) {
                            databaseSchemaTypes.Add(reader[0].ToString());
                        }
                    }
                }

                // The cross join keeps a server type name only if it equals a `SqlDbType` name and
                // also a `SupportedSqlDbType` name, ignoring case. For example, "int" passes if
                // both enums have Int, while "numeric" has no `SqlDbType` member of that name and
                // is dropped.
                var query = (
                    from types in databaseSchemaTypes
                    from netTypes in Enum.GetNames(typeof(SqlDbType))
                    from whiteList in Enum.GetNames(typeof(SupportedSqlDbType))
                    where types.Equals(netTypes, StringComparison.InvariantCultureIgnoreCase) && types.Equals(whiteList, StringComparison.CurrentCultureIgnoreCase)
                    select types                                                              
                );

                // Server types come back in catalog order and under the server's own spelling
                // rather than the enum names.
                return query.ToList();                
            }
        }
    }
}
