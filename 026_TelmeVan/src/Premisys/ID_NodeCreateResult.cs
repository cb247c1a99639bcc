/*
 * Holds one LINQ to SQL result row describing a node. It carries the node's ID and UI identifier,
 * its namespace, and a parent given both as a UI identifier and as a node ID. It also has display
 * text, creation and modification timestamps, two state flags, type and subtype names, an icon ID
 * and a drag-and-drop flag. ColumnAttribute Storage values point LINQ to SQL at the private
 * fields, and the setters simply store values with no notification or validation.
 */
namespace TelmeVan.Premisys
{
	using System;
	using System.Data.Linq;
	
	
	/// <summary>
	/// The class has no TableAttribute and no column sets IsPrimaryKey, so LINQ to SQL reads it
	/// only as a column-mapped row shape.
	/// </summary>
	public class ID_NodeCreateResult
	{
		
		private short _Node_ID;
		
		private string _UI_ID;
		
		private short _NameSpace_ID;
		
		/// <summary>
		/// Parent_Ui_ID and Parent_Node_ID are two independent columns that may each be null; the
		/// class does not check that they name the same parent.
		/// </summary>
		private string _Parent_Ui_ID;
		
		private System.Nullable<short> _Parent_Node_ID;
		
		private string _Name;
		
		private string _Description;
		
		private System.DateTime _CreatedTimeStamp;
		
		private System.DateTime _Modified_TimeStamp;
		
		private bool _Expanded;
		
		private bool _IsSystemGenerated;
		
		private System.Nullable<short> _SubType_ID;
		
		private string _TypeName;
		
		private string _ChildName;
		
		private string _SubTypeName;
		
		private short _Icon_ID;
		
		private System.Nullable<bool> _DragDrop;
		
		public ID_NodeCreateResult()
		{
		}

		/// <summary>
		/// Node_ID is SmallInt NOT NULL, so it fits in a short (-32768 to 32767) and never arrives
		/// as null. Parent_Node_ID uses short?, so a NULL parent reads as null rather than 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Node_ID", DbType="SmallInt NOT NULL")]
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
		/// CanBeNull=false tells LINQ to SQL that the UI_ID column holds no NULL, matching the NOT
		/// NULL in DbType; the C# setter itself still accepts null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string UI_ID
		{
			get
			{
				return this._UI_ID;
			}
			set
			{
				if ((this._UI_ID != value))
				{
					this._UI_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Parent_Ui_ID", DbType="NVarChar(255)")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Parent_Node_ID", DbType="SmallInt")]
		public System.Nullable<short> Parent_Node_ID
		{
			get
			{
				return this._Parent_Node_ID;
			}
			set
			{
				if ((this._Parent_Node_ID != value))
				{
					this._Parent_Node_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Name", DbType="NVarChar(255)")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Description", DbType="NVarChar(255)")]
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
		
		/// <summary>
		/// CreatedTimeStamp and Modified_TimeStamp are DateTime NOT NULL and map to non-nullable
		/// DateTime; an instance built in code without setting them holds DateTime.MinValue.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_CreatedTimeStamp", DbType="DateTime NOT NULL")]
		public System.DateTime CreatedTimeStamp
		{
			get
			{
				return this._CreatedTimeStamp;
			}
			set
			{
				// DateTime != compares ticks only, so a value with equal ticks but a different
				// Kind counts as equal and the setter keeps the old one.
				if ((this._CreatedTimeStamp != value))
				{
					this._CreatedTimeStamp = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Modified_TimeStamp", DbType="DateTime NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Expanded", DbType="Bit NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_IsSystemGenerated", DbType="Bit NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_SubType_ID", DbType="SmallInt")]
		public System.Nullable<short> SubType_ID
		{
			get
			{
				return this._SubType_ID;
			}
			set
			{
				if ((this._SubType_ID != value))
				{
					this._SubType_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_TypeName", DbType="NVarChar(255)")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_ChildName", DbType="NVarChar(255)")]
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
		/// SubTypeName is NVarChar(50) while TypeName and ChildName are NVarChar(255); the class
		/// applies none of these lengths.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_SubTypeName", DbType="NVarChar(50)")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Icon_ID", DbType="SmallInt NOT NULL")]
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
		
		/// <summary>
		/// DragDrop is a nullable Bit, so unlike Expanded and IsSystemGenerated it can read as null
		/// as well as true or false.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_DragDrop", DbType="Bit")]
		public System.Nullable<bool> DragDrop
		{
			get
			{
				return this._DragDrop;
			}
			set
			{
				if ((this._DragDrop != value))
				{
					this._DragDrop = value;
				}
			}
		}
	}
}
