/*
 * Maps rows of the dbo.OutputPoint table to objects through LINQ to SQL and places them under the
 * AccessUIBase hierarchy with a fixed namespace id and Output_ID as the id. Read and Enumerate
 * each open their own data context from the system connection string and dispose it before
 * returning. Each column setter does nothing when the value is unchanged; otherwise it raises
 * PropertyChanging before storing and PropertyChanged after, which LINQ to SQL change tracking
 * relies on.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;

namespace TelmeVan.Premisys {
	[Table(Name = "dbo.OutputPoint")]
	public class OutputPoint : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged {
		public override short NamespaceId { get { return _namespaceId; } }
		/// <summary>
		/// The id is the primary key Output_ID, so NamespaceId and Id together identify one output.
		/// </summary>
		public override short Id { get { return Output_ID; } }

		/// <summary>
		/// Same value as NameSpace.TelmeVan_AccessUI_Output but written as a literal, so the two
		/// must be changed together.
		/// </summary>
		const short _namespaceId = 19;

		short _SIO_ID;

		short _Output_ID;

		short _Mercury_Output_Index;

		short? _RelayMode_ID;

		short? _SCP_ID;

		public static OutputPoint Read(short outputId) {
			OutputPoint outputPoint = null;
			using (PremisysDataContext db = 
				new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
				// Returns null when no row has this Output_ID; as the primary key it matches at
				// most one row.
				outputPoint = db.OutputPoints.FirstOrDefault(op => op.Output_ID == outputId);
			}
			return outputPoint;
		}

		public static List<OutputPoint> Enumerate() {
			List<OutputPoint> opL = null;
			using (PremisysDataContext db = 
				new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
				// ToList runs the query while the context is still open; a lazy query returned
				// past the using block would run against a disposed context.
				opL = db.OutputPoints.ToList<OutputPoint>();
			}
			return opL;
		}

		[Column(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
		public short SIO_ID {
			get { return _SIO_ID; }
			set {
				if (_SIO_ID != value) {
					SendPropertyChanging();
					_SIO_ID = value;
					SendPropertyChanged("SIO_ID");
				}
			}
		}

		[Column(Storage="_Output_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Output_ID {
			get { return _Output_ID; }
			set {
				if (_Output_ID != value) {
					SendPropertyChanging();
					_Output_ID = value;
					SendPropertyChanged("Output_ID");
				}
			}
		}

		[Column(Storage="_Mercury_Output_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Output_Index {
			get { return _Mercury_Output_Index; }
			set {
				if (_Mercury_Output_Index != value) {
					SendPropertyChanging();
					_Mercury_Output_Index = value;
					SendPropertyChanged("Mercury_Output_Index");
				}
			}
		}

		[Column(Storage="_RelayMode_ID", DbType="SmallInt")]
		public short? RelayMode_ID {
			get { return _RelayMode_ID; }
			set {
				// With nullable operands, null compared to null counts as equal, so assigning null
				// over null raises no events.
				if (_RelayMode_ID != value) {
					SendPropertyChanging();
					_RelayMode_ID = value;
					SendPropertyChanged("RelayMode_ID");
				}
			}
		}

		[Column(Storage="_SCP_ID", DbType="SmallInt")]
		public short? SCP_ID {
			get { return _SCP_ID; }
			set {
				if (_SCP_ID != value) {
					SendPropertyChanging();
					_SCP_ID = value;
					SendPropertyChanged("SCP_ID");
				}
			}
		}

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;

		protected virtual void SendPropertyChanging() {
			if ((PropertyChanging != null)) {
				// One shared args object with an empty property name is sent for every property,
				// so handlers cannot tell which property is about to change.
				PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		private static PropertyChangingEventArgs emptyChangingEventArgs = 
			new PropertyChangingEventArgs(String.Empty);

		protected virtual void SendPropertyChanged(String propertyName) {
			if ((PropertyChanged != null)) {
				PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
