/*
 * Maps a row of dbo.PrintQueue as a LINQ to SQL entity with change notifications and two child
 * collections, CardDesignPrintQueues and PrintJobs, joined on PrintQueue_Id. The constructor
 * builds those EntitySets with attach and detach callbacks that set or clear each child's
 * PrintQueue reference, so adding or removing a child keeps both sides in step. The query helpers
 * each open their own PremisysDataContext, run one query or update and dispose it. Most take the
 * connection string from AppContext.One.Settings.SystemDBConnStr, while EnumActivePrintJobs and
 * GetNextSequence take it as an argument. Tokens() and SetMonitorState(bool) forward to their
 * static forms with this queue's PrintQueue_Id.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data.SqlTypes;
using System.Linq;
using System.Linq.Expressions;
namespace TelmeVan.Premisys
{
	[Table(Name="dbo.PrintQueue")]
	public class PrintQueue : INotifyPropertyChanging, INotifyPropertyChanged
	{
		#region Fields
		private int _PrintQueue_Id;
		private string _PrinterName;
		private string _PrintDriver;
		private string _PrintedFromClient;
		private bool _Active;
		private bool _OnHold;
		private int _Threshold;
		private System.Nullable<bool> _AutoStart;
		private System.Nullable<bool> _MonitorInClient;
		private EntitySet<CardDesignPrintQueue> _CardDesignPrintQueues;
		private EntitySet<PrintJob> _PrintJobs;
		#endregion
		
		#region Properties
		/// <summary>
		/// The database assigns this identity; AutoSync.OnInsert copies the new value into the
		/// field after an insert, so a new queue reads 0 until SubmitChanges.
		/// </summary>
		[Column(Storage="_PrintQueue_Id", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int PrintQueue_Id
		{
			get
			{
				return this._PrintQueue_Id;
			}
			set
			{
				if ((this._PrintQueue_Id != value))
				{
					this.SendPropertyChanging();
					this._PrintQueue_Id = value;
					this.SendPropertyChanged("PrintQueue_Id");
				}
			}
		}
		
		[Column(Storage="_PrinterName", DbType="NVarChar(150) NOT NULL", CanBeNull=false)]
		public string PrinterName
		{
			get
			{
				return this._PrinterName;
			}
			set
			{
				if ((this._PrinterName != value))
				{
					this.SendPropertyChanging();
					this._PrinterName = value;
					this.SendPropertyChanged("PrinterName");
				}
			}
		}
		
		[Column(Storage="_PrintDriver", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string PrintDriver
		{
			get
			{
				return this._PrintDriver;
			}
			set
			{
				if ((this._PrintDriver != value))
				{
					this.SendPropertyChanging();
					this._PrintDriver = value;
					this.SendPropertyChanged("PrintDriver");
				}
			}
		}
		
		[Column(Storage="_PrintedFromClient", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string PrintedFromClient
		{
			get
			{
				return this._PrintedFromClient;
			}
			set
			{
				if ((this._PrintedFromClient != value))
				{
					this.SendPropertyChanging();
					this._PrintedFromClient = value;
					this.SendPropertyChanged("PrintedFromClient");
				}
			}
		}
		
		[Column(Storage="_Active", DbType="Bit NOT NULL")]
		public bool Active
		{
			get
			{
				return this._Active;
			}
			set
			{
				if ((this._Active != value))
				{
					this.SendPropertyChanging();
					this._Active = value;
					this.SendPropertyChanged("Active");
				}
			}
		}
		
		[Column(Storage="_OnHold", DbType="Bit NOT NULL")]
		public bool OnHold
		{
			get
			{
				return this._OnHold;
			}
			set
			{
				if ((this._OnHold != value))
				{
					this.SendPropertyChanging();
					this._OnHold = value;
					this.SendPropertyChanged("OnHold");
				}
			}
		}
		
		[Column(Storage="_Threshold", DbType="Int NOT NULL")]
		public int Threshold
		{
			get
			{
				return this._Threshold;
			}
			set
			{
				if ((this._Threshold != value))
				{
					this.SendPropertyChanging();
					this._Threshold = value;
					this.SendPropertyChanged("Threshold");
				}
			}
		}
		
		[Column(Storage="_AutoStart", DbType="Bit")]
		public System.Nullable<bool> AutoStart
		{
			get
			{
				return this._AutoStart;
			}
			set
			{
				if ((this._AutoStart != value))
				{
					this.SendPropertyChanging();
					this._AutoStart = value;
					this.SendPropertyChanged("AutoStart");
				}
			}
		}
		
		[Column(Storage="_MonitorInClient", DbType="Bit")]
		public System.Nullable<bool> MonitorInClient
		{
			get
			{
				return this._MonitorInClient;
			}
			set
			{
				if ((this._MonitorInClient != value))
				{
					this.SendPropertyChanging();
					this._MonitorInClient = value;
					this.SendPropertyChanged("MonitorInClient");
				}
			}
		}
		
		[Association(Name="PrintQueue_CardDesignPrintQueue", Storage="_CardDesignPrintQueues", ThisKey="PrintQueue_Id", OtherKey="PrintQueue_Id")]
		public EntitySet<CardDesignPrintQueue> CardDesignPrintQueues
		{
			get
			{
				return this._CardDesignPrintQueues;
			}
			set
			{
				// Assign replaces the contents of the existing EntitySet rather than the set
				// object, so the detach and attach callbacks run for removed and added items.
				this._CardDesignPrintQueues.Assign(value);
			}
		}
		
		[Association(Name="PrintQueue_PrintJob", Storage="_PrintJobs", ThisKey="PrintQueue_Id", OtherKey="PrintQueue_Id")]
		public EntitySet<PrintJob> PrintJobs
		{
			get
			{
				return this._PrintJobs;
			}
			set
			{
				this._PrintJobs.Assign(value);
			}
		}
		#endregion
		
		#region Constructor
		public PrintQueue()
		{
			// Both sets must exist before any association setter runs, because those setters call
			// Assign on them; the callbacks passed here keep each child's PrintQueue reference
			// matching the set it is in.
			this._CardDesignPrintQueues = new EntitySet<CardDesignPrintQueue>(new Action<CardDesignPrintQueue>(this.attach_CardDesignPrintQueues), new Action<CardDesignPrintQueue>(this.detach_CardDesignPrintQueues));
			this._PrintJobs = new EntitySet<PrintJob>(new Action<PrintJob>(this.attach_PrintJobs), new Action<PrintJob>(this.detach_PrintJobs));
		}
		#endregion
		
		#region Events
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		#endregion
		
		#region Methods
		protected virtual void SendPropertyChanging()
		{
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
		
		private void attach_CardDesignPrintQueues(CardDesignPrintQueue entity)
		{
			// Reports this queue as changing before the child is re-pointed, so a tracking
			// DataContext records the change.
			this.SendPropertyChanging();
			entity.PrintQueue = this;
		}
		
		private void detach_CardDesignPrintQueues(CardDesignPrintQueue entity)
		{
			this.SendPropertyChanging();
			entity.PrintQueue = null;
		}
		
		private void attach_PrintJobs(PrintJob entity)
		{
			this.SendPropertyChanging();
			entity.PrintQueue = this;
		}
		
		private void detach_PrintJobs(PrintJob entity)
		{
			this.SendPropertyChanging();
			entity.PrintQueue = null;
		}
		#endregion
		
		#region Logic methods
		/// <summary>
		/// Marks all print jobs of this queue for a purge.
		/// </summary>
		public void Purge()
		{
			// Only sets PrintJobAction_Id to PJA_Purged in memory; nothing is saved until the
			// DataContext tracking these jobs calls SubmitChanges. Once saved, the jobs drop out
			// of EnumActivePrintJobs, which lists only PJA_None jobs.
			foreach (var token in PrintJobs) { token.PrintJobAction_Id = (int)PrintJobAction.PJA_Purged; }
		}


		/// <summary>
		/// Shared by every SendPropertyChanging call; the empty name means the changing event does
		/// not say which property.
		/// </summary>
		static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		public static List<PrintJob> Tokens(int printQueueId)
		{
			List<PrintJob> tokens = new List<PrintJob>();

			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// The chained Where clauses are ANDed into one query: a job of this queue counts
				// as a token only when PrintPosition, CardDesignId and CardholderCardId are all
				// -1.
				var matches = dataContext.PrintJobs
				.Where(job => job.PrintQueue_Id == printQueueId)
				.Where(job => job.PrintPosition == -1)
				.Where(job => job.CardDesignId == -1)
				.Where(job => job.CardholderCardId == -1);

				// ToList runs the query while the context is still open; a deferred query returned
				// past the using block would meet a disposed context.
				tokens = matches.ToList();
			}
			return tokens;
		}

		public List<PrintJob> Tokens()
		{
			// Uses the connection string from AppContext settings, not one passed in.
			return PrintQueue.Tokens(this.PrintQueue_Id);
		}

		public List<PrintJob> EnumActivePrintJobs(string SystemDBConnStr)
		{
			using (PremisysDataContext dataContext = new PremisysDataContext(SystemDBConnStr))
			{
				// Active means PrintJobAction_Id equals PJA_None; jobs come back ordered by
				// LocalQueueIndex, lowest first, and the list is built before the context is
				// disposed.
				var matches = dataContext.PrintJobs.Where(job => job.PrintQueue_Id == PrintQueue_Id)
							.Where(job => job.PrintJobAction_Id == (int)PrintJobAction.PJA_None).OrderBy(job => job.LocalQueueIndex);

				return matches.ToList();
			}
		}

		public static int GetNextSequence(int printQueueId, string SystemDBConnStr)
		{
			// Example: active jobs with LocalQueueIndex values 3 and 7 give 8; an unknown queue
			// ID, no active jobs, or only null indexes give 1.
			int sequenceNumber = 1;
			using (PremisysDataContext dataContext = new PremisysDataContext(SystemDBConnStr))
			{
				var item = dataContext.PrintQueues.Where(printque => printque.PrintQueue_Id == printQueueId).FirstOrDefault();
				if (item != null)
				{
					// EnumActivePrintJobs opens a second context with the same connection string,
					// so only PJA_None jobs count toward the maximum.
					var allJobsInQueue = item.EnumActivePrintJobs(SystemDBConnStr);
					int count = allJobsInQueue.Count;
					if (count > 0)
					{
						// Max over int? skips nulls and returns null only when every index is
						// null; the HasValue check then keeps the default of 1.
						int? max = allJobsInQueue.Select(job => job.LocalQueueIndex).Max();

						if (max.HasValue)
							sequenceNumber = max.Value + 1;
					}
				}
			}

			return sequenceNumber;
		}

		public static void SetMonitorState(int printQueueId, bool monitorInClient)
		{
			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// SingleOrDefault gives null for an unknown ID, and SubmitChanges below then has
				// nothing to write. It also writes nothing when the flag already holds this value,
				// because the setter then raises no change.
				PrintQueue queue = dataContext.PrintQueues.SingleOrDefault(c => c.PrintQueue_Id == printQueueId);
				if (queue != null)
				{
					queue.MonitorInClient = monitorInClient;
				}

				dataContext.SubmitChanges();

			}
		}

		public void SetMonitorState(bool monitorInClient)
		{
			// Updates the database row through a separate context; this object's own
			// MonitorInClient field keeps its old value.
			SetMonitorState(PrintQueue_Id, monitorInClient);
		}

		public static PrintQueue Read(int printQueueId)
		{
			PrintQueue queueToRead = null;
			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// Returns null when no queue has this ID; the returned entity outlives the context
				// it was loaded from, so changes made to it cannot be submitted through that
				// context.
				queueToRead = dataContext.PrintQueues.SingleOrDefault(q => q.PrintQueue_Id == printQueueId);
			}
			return queueToRead;
		}
		#endregion
	}
}
