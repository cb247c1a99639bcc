/*
 * Holds one node row returned by a LINQ to SQL query: identifiers, the parent link given both as a
 * string and as a number, display text, two timestamps, flags and type names. Each property maps
 * to a column through ColumnAttribute, with Storage naming the private field, so the mapper fills
 * the fields directly and callers read them through the getters. Setters write only when the
 * incoming value differs and raise no notification. Nullable columns use Nullable<short>,
 * Nullable<bool> or null strings.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_NodeReadResult
    {
        private short _Node_ID;

        /// <summary>
        /// The column is NOT NULL, yet a freshly constructed instance still holds null here until a
        /// row is loaded.
        /// </summary>
        private string _UI_ID;

        private short _NameSpace_ID;

        /// <summary>
        /// The parent is recorded twice, as the string _Parent_Ui_ID and the nullable
        /// _Parent_Node_ID, and nothing here checks that the two agree.
        /// </summary>
        private string _Parent_Ui_ID;

        private System.Nullable<short> _Parent_Node_ID;

        private string _Name;

        private string _Description;

        /// <summary>
        /// Both timestamps are non-nullable DateTime and hold DateTime.MinValue until a row is
        /// loaded.
        /// </summary>
        private System.DateTime _CreatedTimeStamp;

        private System.DateTime _Modified_TimeStamp;

        private bool _Expanded;

        private bool _IsSystemGenerated;

        private System.Nullable<short> _SubType_ID;

        private string _TypeName;

        private string _ChildName;

        private string _SubTypeName;

        private short _Icon_ID;

        /// <summary>
        /// Nullable&lt;bool&gt; gives three states: true, false, and null for a NULL Bit column.
        /// </summary>
        private System.Nullable<bool> _DragDrop;

        /// <summary>
        /// LINQ to SQL needs this public parameterless constructor to create each row object before
        /// it fills the fields.
        /// </summary>
        public ID_NodeReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
        public short Node_ID
        {
            get
            {
                return this._Node_ID;
            }
            set
            {
                if ((this._Node_ID != value))
                {
                    this._Node_ID = value;
                }
            }
        }

        /// <summary>
        /// CanBeNull=false tells LINQ to SQL the column never holds NULL, which matches NOT NULL in
        /// the DbType.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
        public string UI_ID
        {
            get
            {
                return this._UI_ID;
            }
            set
            {
                // The comparison is by string content, so "A" replacing another "A" instance
                // leaves the field unchanged.
                if ((this._UI_ID != value))
                {
                    this._UI_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
        public short NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                if ((this._NameSpace_ID != value))
                {
                    this._NameSpace_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Parent_Ui_ID", DbType="NVarChar(255)")]
        public string Parent_Ui_ID
        {
            get
            {
                return this._Parent_Ui_ID;
            }
            set
            {
                if ((this._Parent_Ui_ID != value))
                {
                    this._Parent_Ui_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Parent_Node_ID", DbType="SmallInt")]
        public System.Nullable<short> Parent_Node_ID
        {
            get
            {
                return this._Parent_Node_ID;
            }
            set
            {
                // Example: stored 4 with value null gives 4 != null, which is true under lifted
                // comparison, so null is written and the parent id is cleared.
                if ((((System.Nullable<int>)(this._Parent_Node_ID) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._Parent_Node_ID.HasValue != value.HasValue)))
                {
                    this._Parent_Node_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
        public string Description
        {
            get
            {
                return this._Description;
            }
            set
            {
                if ((this._Description != value))
                {
                    this._Description = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CreatedTimeStamp", DbType="DateTime NOT NULL")]
        public System.DateTime CreatedTimeStamp
        {
            get
            {
                return this._CreatedTimeStamp;
            }
            set
            {
                // DateTime != compares ticks only, so a value with the same ticks but a different
                // Kind counts as equal and the stored Kind is kept.
                if ((this._CreatedTimeStamp != value))
                {
                    this._CreatedTimeStamp = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Modified_TimeStamp", DbType="DateTime NOT NULL")]
        public System.DateTime Modified_TimeStamp
        {
            get
            {
                return this._Modified_TimeStamp;
            }
            set
            {
                if ((this._Modified_TimeStamp != value))
                {
                    this._Modified_TimeStamp = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Expanded", DbType="Bit NOT NULL")]
        public bool Expanded
        {
            get
            {
                return this._Expanded;
            }
            set
            {
                if ((this._Expanded != value))
                {
                    this._Expanded = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsSystemGenerated", DbType="Bit NOT NULL")]
        public bool IsSystemGenerated
        {
            get
            {
                return this._IsSystemGenerated;
            }
            set
            {
                if ((this._IsSystemGenerated != value))
                {
                    this._IsSystemGenerated = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SubType_ID", DbType="SmallInt")]
        public System.Nullable<short> SubType_ID
        {
            get
            {
                return this._SubType_ID;
            }
            set
            {
                // Same widening to Nullable<int> as Parent_Node_ID. Null to null skips the write,
                // and 0 to null writes null.
                if ((((System.Nullable<int>)(this._SubType_ID) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._SubType_ID.HasValue != value.HasValue)))
                {
                    this._SubType_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeName", DbType="NVarChar(255)")]
        public string TypeName
        {
            get
            {
                return this._TypeName;
            }
            set
            {
                if ((this._TypeName != value))
                {
                    this._TypeName = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChildName", DbType="NVarChar(255)")]
        public string ChildName
        {
            get
            {
                return this._ChildName;
            }
            set
            {
                if ((this._ChildName != value))
                {
                    this._ChildName = value;
                }
            }
        }

        /// <summary>
        /// This column is declared NVarChar(50), shorter than the other string columns, and the
        /// limit is not checked in this class.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SubTypeName", DbType="NVarChar(50)")]
        public string SubTypeName
        {
            get
            {
                return this._SubTypeName;
            }
            set
            {
                if ((this._SubTypeName != value))
                {
                    this._SubTypeName = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Icon_ID", DbType="SmallInt NOT NULL")]
        public short Icon_ID
        {
            get
            {
                return this._Icon_ID;
            }
            set
            {
                if ((this._Icon_ID != value))
                {
                    this._Icon_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DragDrop", DbType="Bit")]
        public System.Nullable<bool> DragDrop
        {
            get
            {
                return this._DragDrop;
            }
            set
            {
                // The cast keeps Nullable<bool>, so no widening happens. Stored null with value
                // false writes false, stored true with value null writes null, and null to null
                // skips the write.
                if ((((System.Nullable<bool>)(this._DragDrop) 
                            != ((System.Nullable<bool>)(value))) 
                            || (this._DragDrop.HasValue != value.HasValue)))
                {
                    this._DragDrop = value;
                }
            }
        }
    }
}
