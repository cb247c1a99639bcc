/*
 * Maps dbo.InputPoint rows to LINQ to SQL entities and exposes each through the AccessUIBase
 * members NamespaceId, a fixed constant, and Id, which is Input_ID. Read and Enumerate each open a
 * PremisysDataContext on the application's system connection string, materialize the rows, and
 * dispose the context before returning. Every mapped setter compares, raises PropertyChanging,
 * assigns, then raises PropertyChanged with the property name.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using SKDPremisysLib;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using TKPremisysLib_v1_3;
using System.ComponentModel;
using System.Data;
using Microsoft.VisualBasic;

namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.InputPoint")]
	public class InputPoint : AccessUIBase, global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
	{
		
		/// <summary>
        ///  Id of the corresponding NameSpace for the AccessUIBase class
        /// </summary>
        private const Int16 _namespaceId = 17;

		/// <summary>
		/// One shared instance with an empty property name serves every PropertyChanging raise,
		/// since that event only signals that some column is about to change, so no per-property
		/// argument is allocated.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _SIO_ID;

		private short _Input_ID;

		private short _Mercury_Input_Index;

		private System.Nullable<short> _Debounce;

		private System.Nullable<short> _Hold_Time;

		private System.Nullable<short> _ICVT_ID;

		private System.Nullable<short> _SCP_ID;

        public override Int16 NamespaceId
		{
			get
			{
				return InputPoint._namespaceId;
			}
        }

        /// <summary>
        ///  Returns this object's Node identifier. (Overrides base implementation.)
        /// </summary>
        public override Int16 Id
        {
            // Read-only.
            get
            {
                // The node identifier is the table's primary key, so Id and Input_ID always agree
                // and no separate field is kept.
                return Input_ID;
            }
        }

		public static InputPoint Read(Int16 inputId)
		{
			InputPoint rtn = null;

			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// FirstOrDefault yields null when no row has this Input_ID, and the primary key
				// allows at most one match.
				rtn = dataContext.InputPoints.FirstOrDefault(ip => ip.Input_ID == inputId);
			}
			return rtn;
		}

		public static List<InputPoint> Enumerate()
		{
            // Create the output list.
			List<InputPoint> rtn = null;

			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// ToList runs the query while the context is still open, because a deferred query
				// returned past the using block would fail on enumeration once its context is
				// disposed.
				rtn = dataContext.InputPoints.ToList();
			}
			
            // Return to the caller.
            return rtn;
		}

		public InputPoint()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
		public short SIO_ID
		{
			get
			{
				return this._SIO_ID;
			}
			set
			{
				// The setter only notifies when the value actually differs, so assigning the
				// current value leaves the entity unmodified in a tracking context.
				if ((this._SIO_ID != value))
				{
					// Changing must fire before the assignment so a tracking DataContext can
					// capture the original values; raised afterward, the new value would be
					// recorded as the original and no update would be detected.
					this.SendPropertyChanging();
					this._SIO_ID = value;
					this.SendPropertyChanged("SIO_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Input_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Input_ID
		{
			get
			{
				return this._Input_ID;
			}
			set
			{
				if ((this._Input_ID != value))
				{
					this.SendPropertyChanging();
					this._Input_ID = value;
					this.SendPropertyChanged("Input_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Input_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Input_Index
		{
			get
			{
				return this._Mercury_Input_Index;
			}
			set
			{
				if ((this._Mercury_Input_Index != value))
				{
					this.SendPropertyChanging();
					this._Mercury_Input_Index = value;
					this.SendPropertyChanged("Mercury_Input_Index");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Debounce", DbType="SmallInt")]
		public System.Nullable<short> Debounce
		{
			get
			{
				return this._Debounce;
			}
			set
			{
				// The lifted != on Nullable<short> treats null as a distinct value: going from
				// null to 0 notifies, while null to null does not.
				if ((this._Debounce != value))
				{
					this.SendPropertyChanging();
					this._Debounce = value;
					this.SendPropertyChanged("Debounce");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Hold_Time", DbType="SmallInt")]
		public System.Nullable<short> Hold_Time
		{
			get
			{
				return this._Hold_Time;
			}
			set
			{
				if ((this._Hold_Time != value))
				{
					this.SendPropertyChanging();
					this._Hold_Time = value;
					this.SendPropertyChanged("Hold_Time");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ICVT_ID", DbType="SmallInt")]
		public System.Nullable<short> ICVT_ID
		{
			get
			{
				return this._ICVT_ID;
			}
			set
			{
				if ((this._ICVT_ID != value))
				{
					this.SendPropertyChanging();
					this._ICVT_ID = value;
					this.SendPropertyChanged("ICVT_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
		public System.Nullable<short> SCP_ID
		{
			get
			{
				return this._SCP_ID;
			}
			set
			{
				if ((this._SCP_ID != value))
				{
					this.SendPropertyChanging();
					this._SCP_ID = value;
					this.SendPropertyChanged("SCP_ID");
				}
			}
		}

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;

		protected virtual void SendPropertyChanging()
		{
			// The null check guards against raising an event that has no subscribers, which would
			// throw a NullReferenceException.
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
