/*
 * Carries one LINQ to SQL result row for an access area: a non-null SmallInt key plus mode and
 * occupancy columns that are all nullable, because their DbType lacks NOT NULL. LINQ to SQL fills
 * the private fields named by each Column attribute's Storage value, so a field renamed without
 * updating Storage no longer matches its mapping. The setters copy only differing values and
 * notify no one.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_AccessAreaReadResult
	{
		private short _AccessArea_ID;

		private System.Nullable<short> _Multi_Occupancy;

		private System.Nullable<short> _AccessAreaMode_ID;

		private System.Nullable<short> _Occupancy_Control_Enable;

		private System.Nullable<int> _Occupancy_Set;

		private System.Nullable<int> _Occupancy_Max;

		private System.Nullable<int> _Occupancy_Up;

		private System.Nullable<int> _Occupancy_Down;

		public ID_AccessAreaReadResult()
		{
		}

		/// <summary>
		/// This is the only column here declared NOT NULL, and so the only property that is a plain
		/// short rather than a Nullable.
		/// </summary>
		[Column(Storage="_AccessArea_ID", DbType="SmallInt NOT NULL")]
		public short AccessArea_ID
		{
			get
			{
				return this._AccessArea_ID;
			}
			set
			{
				if ((this._AccessArea_ID != value))
				{
					this._AccessArea_ID = value;
				}
			}
		}

		/// <summary>
		/// A SQL NULL arrives as null rather than zero, so callers must check HasValue before they
		/// use the number.
		/// </summary>
		[Column(Storage="_Multi_Occupancy", DbType="SmallInt")]
		public System.Nullable<short> Multi_Occupancy
		{
			get
			{
				return this._Multi_Occupancy;
			}
			set
			{
				// Lifted != on a Nullable treats null against null as equal, so assigning null
				// over null leaves the field alone, while null against a value counts as a change.
				if ((this._Multi_Occupancy != value))
				{
					this._Multi_Occupancy = value;
				}
			}
		}

		[Column(Storage="_AccessAreaMode_ID", DbType="SmallInt")]
		public System.Nullable<short> AccessAreaMode_ID
		{
			get
			{
				return this._AccessAreaMode_ID;
			}
			set
			{
				if ((this._AccessAreaMode_ID != value))
				{
					this._AccessAreaMode_ID = value;
				}
			}
		}

		[Column(Storage="_Occupancy_Control_Enable", DbType="SmallInt")]
		public System.Nullable<short> Occupancy_Control_Enable
		{
			get
			{
				return this._Occupancy_Control_Enable;
			}
			set
			{
				if ((this._Occupancy_Control_Enable != value))
				{
					this._Occupancy_Control_Enable = value;
				}
			}
		}

		/// <summary>
		/// The four occupancy columns are Int rather than SmallInt, so they map to nullable int;
		/// comparing one with a short id widens the short first.
		/// </summary>
		[Column(Storage="_Occupancy_Set", DbType="Int")]
		public System.Nullable<int> Occupancy_Set
		{
			get
			{
				return this._Occupancy_Set;
			}
			set
			{
				if ((this._Occupancy_Set != value))
				{
					this._Occupancy_Set = value;
				}
			}
		}

		[Column(Storage="_Occupancy_Max", DbType="Int")]
		public System.Nullable<int> Occupancy_Max
		{
			get
			{
				return this._Occupancy_Max;
			}
			set
			{
				if ((this._Occupancy_Max != value))
				{
					this._Occupancy_Max = value;
				}
			}
		}

		[Column(Storage="_Occupancy_Up", DbType="Int")]
		public System.Nullable<int> Occupancy_Up
		{
			get
			{
				return this._Occupancy_Up;
			}
			set
			{
				if ((this._Occupancy_Up != value))
				{
					this._Occupancy_Up = value;
				}
			}
		}

		[Column(Storage="_Occupancy_Down", DbType="Int")]
		public System.Nullable<int> Occupancy_Down
		{
			get
			{
				return this._Occupancy_Down;
			}
			set
			{
				if ((this._Occupancy_Down != value))
				{
					this._Occupancy_Down = value;
				}
			}
		}
	}
}
