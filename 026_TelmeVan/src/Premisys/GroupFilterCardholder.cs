/*
 * Maps a row of dbo.GroupFilterCardholder, which pairs a group ID with a cardholder filter ID; the
 * two columns together form the primary key. Setters raise PropertyChanging before, and
 * PropertyChanged after, a real change so a DataContext can track edits.
 */
using System;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data.SqlTypes;
using System.Linq.Expressions;
using System.ComponentModel;

namespace TelmeVan.Premisys
{
	[Table(Name = "dbo.GroupFilterCardholder")]
	public class GroupFilterCardholder : INotifyPropertyChanging, INotifyPropertyChanged {

		private int _Group_ID;
		private int _CardholderFilter_ID;

		public GroupFilterCardholder()
		{}
		
		/// <summary>
		/// Part of a composite key: LINQ to SQL refuses to submit a change to a key member of an
		/// entity it already tracks, so recording a different pairing needs a new row.
		/// </summary>
		[Column(Storage="_Group_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int Group_ID {
			get {
				return this._Group_ID;
			}
			set {
				if ((this._Group_ID != value)) {
					this.SendPropertyChanging();
					this._Group_ID = value;
					this.SendPropertyChanged("Group_ID");
				}
			}
		}
		
		[Column(Storage="_CardholderFilter_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int CardholderFilter_ID {
			get {
				return this._CardholderFilter_ID;
			}
			set {
				if ((this._CardholderFilter_ID != value)) {
					this.SendPropertyChanging();
					this._CardholderFilter_ID = value;
					this.SendPropertyChanged("CardholderFilter_ID");
				}
			}
		}

		#region INotifyPropertyChanging Members
		public event PropertyChangingEventHandler PropertyChanging;
		/// <summary>
		/// One shared args object with an empty property name is reused for every changing
		/// notification, so listeners learn that a change is coming but not which property.
		/// </summary>
		static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		protected virtual void SendPropertyChanging() {
			if ((this.PropertyChanging != null)) {
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		#endregion

		#region INotifyPropertyChanged Members
		public event PropertyChangedEventHandler PropertyChanged;

		protected virtual void SendPropertyChanged(String propertyName) {
			if ((this.PropertyChanged != null)) {
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
		#endregion
	}

}
