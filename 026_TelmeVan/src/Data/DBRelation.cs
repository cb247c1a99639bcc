/*
 * Describes one link between two tables: the base table and its primary-key column, the related
 * table and its foreign-key column, the kind of relationship, and flags for constraints and
 * cascading deletes and updates. It is a plain property bag with no validation. DBRelationSet.Load
 * creates these from database metadata and fills in the tables, columns, name and relationship
 * type.
 */
using System;

namespace TelmeVan.Data
{
    //Just in-case we need to store our designer properties to a File
    [Serializable()]
    public class DBRelation
    {
        private string m_sRelationName;
        /// <summary>
        /// Starts as an empty DBTableInfo rather than null. The setter accepts any value, including
        /// null.
        /// </summary>
        private DBTableInfo m_BaseTable;
        private string m_sPrimaryKeyColumn;
        private DBTableInfo m_RelatedTable;
        private string m_sForeignKeyColumn;
        /// <summary>
        /// Has no access modifier, so it is private like the other fields.
        /// </summary>
        DBRelation.Relationship m_RelationType;
        private bool m_bEnforceConstraints;
        private bool m_bCascadeDeletes;
        private bool m_bCascadeUpdates;

        public string RelationName
        {
            get { return m_sRelationName; }
            set { m_sRelationName = value; }
        }

        public DBTableInfo BaseTable
        {
            get { return m_BaseTable; }
            set { m_BaseTable = value; }
        }

        public string PrimaryKeyColumn
        {
            get { return m_sPrimaryKeyColumn; }
            set { m_sPrimaryKeyColumn = value; }
        }

        public DBTableInfo RelatedTable
        {
            get { return m_RelatedTable; }
            set { m_RelatedTable = value; }
        }

        public string ForeignKeyColumn
        {
            get { return m_sForeignKeyColumn; }
            set { m_sForeignKeyColumn = value; }
        }

        public DBRelation.Relationship TypeOfRelationship
        {
            get { return m_RelationType; }
            set { m_RelationType = value; }
        }

        public bool EnforceConstraints
        {
            get { return m_bEnforceConstraints; }
            set { m_bEnforceConstraints = value; }
        }

        public bool EnforceCascadeDeletes
        {
            get { return m_bCascadeDeletes; }
            set { m_bCascadeDeletes = value; }
        }

        public bool EnforceCascadeUpdates
        {
            get { return m_bCascadeUpdates; }
            set { m_bCascadeUpdates = value; }
        }

        //Declare DBRelation Type of relationship
        public enum Relationship { OneToOne, OneToMany, ManyToOne };

        //Default Constructor
        public DBRelation()
        {
            //Declare runtime evironment table objects
            BaseTable = new DBTableInfo();
            RelatedTable = new DBTableInfo();

            // String fields start as empty strings, not null, so a new relation can be read before
            // anything is assigned.
            m_sRelationName = string.Empty;
            m_sPrimaryKeyColumn = string.Empty;
            m_sForeignKeyColumn = string.Empty;
            // Defaults are one-to-many, with constraints, cascading deletes and cascading updates
            // all on. DBRelationSet.Load always overwrites the relationship type but leaves the
            // three flags at true.
            m_RelationType = Relationship.OneToMany;
            m_bEnforceConstraints = true;
            m_bCascadeDeletes = true;
            m_bCascadeUpdates = true;
        }
    }
}
