/*
 * A typed CollectionBase of DBRelation objects that Load fills from database key metadata around
 * the master table "Cardholders". Load stores the connection string and asks DataAccess for every
 * table name. For each table other than the master, it looks up key columns linking Cardholders to
 * that table; if none are reported, it looks up a link from that table to "CardholderKeys". Every
 * lookup that yields both key columns becomes a numbered relation. A fixed relation between
 * "Cardholder_Card" and "BadgeType" is appended last. Load only appends, so any entries already in
 * the collection stay.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace TelmeVan.Data
{
    //Our DBRelation object Collection (Relation Set)
    [Serializable()]
    public class DBRelationSet : CollectionBase
    {
        private string _mSRelationSetName;
        private string _connStr;

        public string Name
        {
            get { return _mSRelationSetName; }
            set { _mSRelationSetName = value; }
        }

        //Indexer Property
        public DBRelation this[int Index]
        {
            get
            {
                return (DBRelation)InnerList[Index];
            }
            set
            {
                InnerList[Index] = value;
            }
        }

        public string ConnectionString
        {
            get { return _connStr; }
            set { _connStr = value; }
        }

        //Add a DBRelation
        public int Add(DBRelation RelationObject)
        {
            // Returns the new item's index. Adding straight to InnerList bypasses CollectionBase's
            // OnValidate and OnInsert hooks.
            return InnerList.Add(RelationObject);
        }

        [System.ComponentModel.Localizable(false)]
		public void Load(string CardholdersDBConnStr)
        {
            DataAccess dbConnection = new DataAccess();
            // Every DataAccess call below reads this property, so the collection keeps the string
            // it was loaded from.
            ConnectionString = CardholdersDBConnStr;

            //Query all available table names from the database
            List<string> TableNames = DataAccess.GetTables(ConnectionString);

            //Iterate thru each table and create DBRelation objects
            int i = 0;
            //Master Table
            string MasterTableName = "Cardholders";
            //Specifics tables
            string DetailTableName = "CardholderKeys";

            //Hookup all available relations from Database
            foreach(string TableName in TableNames)
            {
                // The master table itself is skipped. string.Equals is ordinal and case-sensitive,
                // so only the exact spelling "Cardholders" is skipped.
                if(!TableName.Equals(MasterTableName))
                {
                    // The out arguments overwrite these. A relation is added only when both come
                    // back non-empty.
                    string PKeyColumn = string.Empty;
                    string FKeyColumn = string.Empty;

                    //Check for One-to-many relations
                    bool IsFound = DataAccess.GetTableForeignKey(MasterTableName, TableName, ConnectionString, out FKeyColumn, out PKeyColumn);

                    //Check for One-to-one
                    if(!IsFound)
                    {
                        // Fallback used when the first lookup reports nothing. Its return value is
                        // ignored: the out columns alone decide whether a relation is built, and
                        // its base table will be CardholderKeys.
                        DataAccess.GetTableForeignKey(TableName, DetailTableName, ConnectionString, out FKeyColumn, out PKeyColumn);
                    }

                    //Set DBRelationObject 
                    if(!string.IsNullOrEmpty(PKeyColumn) && !string.IsNullOrEmpty(FKeyColumn))
                    {
                        DBRelation RelationObj = new DBRelation();
                        DBTableInfo RTable = new DBTableInfo(TableName);
                        DBTableInfo _baseTable = null;
                        // IsFound chooses the base table: Cardholders when the first lookup
                        // matched, otherwise CardholderKeys.
                        if(IsFound) _baseTable = new DBTableInfo(MasterTableName);
                        else _baseTable = new DBTableInfo(DetailTableName);
                        RelationObj.BaseTable = _baseTable;
                        RelationObj.RelatedTable = RTable;
                        RelationObj.PrimaryKeyColumn = PKeyColumn;
                        RelationObj.ForeignKeyColumn = FKeyColumn;
                        // The counter advances only when a relation is added, so names have no
                        // gaps. For example, three matching tables give Relation0 to Relation2,
                        // and the fixed relation after the loop becomes Relation3.
                        RelationObj.RelationName = "Relation" + i.ToString();
                        i++;

                        //Since we know the exact constraints for Cardholer - CardholderExt and Cardholder - CardholderKeys (because these 
                        //relations are required by our application) we can set it directly here.
                        if(TableName == "CardholderExt" || TableName == "CardholderKeys")
                        {
                            // These two tables are always one-to-one, whichever lookup matched.
                            RelationObj.TypeOfRelationship = DBRelation.Relationship.OneToOne;
                        }
                        else
                        {
                            // For any other table, the lookup that matched sets the kind: the
                            // Cardholders lookup gives OneToMany and the CardholderKeys fallback
                            // gives ManyToOne.
                            if(IsFound)
                            {
                                RelationObj.TypeOfRelationship = DBRelation.Relationship.OneToMany;
                            }
                            else
                            {
                                RelationObj.TypeOfRelationship = DBRelation.Relationship.ManyToOne;
                            }
                        }

                        //Add this Relationship object to the collection
                        this.Add(RelationObj);
                    }
                }
            }

            //Specific Table relations (we cannot get this relationship from Get Table Foreign Key
            DBRelation RelationObj2 = new DBRelation();
            // Added after the loop whatever the database reported, with BadgeType_ID as both key
            // columns. It is the last entry Load adds.
            DBTableInfo RTable2 = new DBTableInfo("BadgeType");
            DBTableInfo _baseTable2 = new DBTableInfo("Cardholder_Card");
            RelationObj2.BaseTable = _baseTable2;
            RelationObj2.RelatedTable = RTable2;
            RelationObj2.PrimaryKeyColumn = "BadgeType_ID";
            RelationObj2.ForeignKeyColumn = "BadgeType_ID";
            RelationObj2.RelationName = "Relation" + i.ToString();
            RelationObj2.TypeOfRelationship = DBRelation.Relationship.ManyToOne;
            this.Add(RelationObj2);
        }
    }
}
