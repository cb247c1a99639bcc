using System;
using System.Linq;
using System.Collections.Generic;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.ComponentModel;
using SKDPremisysLib;

namespace TelmeVan.Premisys
{
	/// <summary>
	/// One queued command for a door controller, mapped to dbo.MercuryCommandQueue. Equality and
	/// hashing use QueueIdx only.
	/// </summary>
	[global::System.Serializable()]
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.MercuryCommandQueue")]
	public class MercuryCommandQueue : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
	{
		
        /// <summary>
        /// Each value is stored in the SmallInt CommandNumber column through a cast to short. An
        /// added value must lie within -32768..32767; outside that range it wraps silently in the
        /// default unchecked context (40000 becomes -25536).
        /// </summary>
        public enum PanelCommandType
        {
            Card_Delete = 3305,
            Card_Add_5304 = 5304,
            Card_Add_7304 = 7304,
            ElevatorAccessLevelConfig = 502,
            Unknown = -1,
            // The names the access layer's card and elevator commands use.
            AddEditCard_GeneralAccess = Card_Add_5304,
            AddEditCard_MxmAccess = Card_Add_7304,
            DeleteCard_GeneralAccess = Card_Delete,
            FireAlarmReport_MxEVP = ElevatorAccessLevelConfig,
        }

        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        private long _QueueIdx;

        private System.DateTime _DateQueued;

        private short _ControllerId;

        private short _CommandNumber;

        private string _CommandDetails;

        private System.Data.Linq.Binary _CommandData;

        /// <summary>
        /// ControllerName property is not stored in the MercuryCommandQueue table, but this property is
        /// populated when entries are read from the table for presentation in the UI.
        /// </summary>
        public string ControllerName { get; private set; }

        private const string UNKNOWN_CONTROLLER_NAME = "Unknown Controller";

        /// <summary>
        /// Create a command queue entry.
        /// </summary>
        /// <param name="controllerId">Id of the Mercury Access controller.</param>
        /// <param name="commandType">PanelCommandType queueing</param>
        /// <param name="details">Description of the command</param>
        /// <param name="commandData">The byte stream of the command</param>
        /// <returns>MercuryCommandQueue object</returns>
        public static MercuryCommandQueue Create(Int16 controllerId, PanelCommandType commandType, string details, Byte[] commandData)
        {
            MercuryCommandQueue rtn = null;

            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // DateQueued is local time on the machine running this code, not UTC.
                rtn = new MercuryCommandQueue()
                {
                     CommandData = commandData
                    ,CommandDetails = details
                    ,CommandNumber = (short)commandType
                    ,ControllerId = controllerId
                    ,DateQueued = DateTime.Now
                };

                dataContext.MercuryCommandQueues.InsertOnSubmit(rtn);
                // SubmitChanges inserts the row. Through AutoSync, it also fills QueueIdx with the
                // identity the database assigned, before the entry is returned.
                dataContext.SubmitChanges();

                // The name is looked up after the insert, in the same context. When no node
                // matches, ControllerName stays null, whereas the Enumerate and Read paths use
                // "Unknown Controller".
                rtn.ControllerName = dataContext.Nodes
                                    .Where(n => n.NameSpace_ID == NameSpaceIdEnum.SCP)
                                    .Where(n => n.Node_ID == controllerId)
                                    .Select(n => n.Name)
                                    .FirstOrDefault();
            }

            return rtn;
        }

        /// <summary>
        /// Return commands from the queue.
        /// </summary>
        /// <returns>List of queued commands</returns>
        public static List<MercuryCommandQueue> Enumerate(int limit)
        {
            // Create the list.
            List<MercuryCommandQueue> rtn = new List<MercuryCommandQueue>();

            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // An int argument selects this overload and an Int16 argument selects the
                // per-controller overload, so the argument type decides whether the number is a
                // count or a controller id.
                rtn = Enumerate(dataContext, limit);
            }

            return rtn;
        }

        /// <summary>
        /// Return commands from the queue.
        /// </summary>
        /// <returns>List of queued commands</returns>
        public static List<MercuryCommandQueue> Enumerate(PremisysDataContext dataContext, int limit)
        {
            // Create the list.
            List<MercuryCommandQueue> rtn = new List<MercuryCommandQueue>();

            // Takes the limit entries with the highest QueueIdx, then returns them in ascending
            // order. With indices 1..10 and limit 3, the result is 8, 9, 10. A limit of 0 gives an
            // empty list.
            rtn = dataContext.MercuryCommandQueues
                    .OrderByDescending(q => q.QueueIdx)
                    .Take(limit)
                    .OrderBy(q => q.QueueIdx)
                    .ToList();

            rtn = PopulateControllerNames(rtn, dataContext);

            return rtn;
        }

        /// <summary>
        /// Return commands from the queue for a specific controller.
        /// </summary>
        /// <returns>List of queued commands</returns>
        public static List<MercuryCommandQueue> Enumerate(Int16 controllerId)
        {
            // Create the list.
            List<MercuryCommandQueue> rtn = new List<MercuryCommandQueue>();

            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                rtn = Enumerate(controllerId, dataContext);
            }

            return rtn;
        }

        /// <summary>
        /// Return commands from the queue for a specific controller.
        /// </summary>
        /// <returns>List of queued commands</returns>
        public static List<MercuryCommandQueue> Enumerate(Int16 controllerId, PremisysDataContext dataContext)
        {
            // Create the list.
            List<MercuryCommandQueue> rtn = new List<MercuryCommandQueue>();

            // Returns every entry for the controller, in no order set by this query.
            rtn = dataContext.MercuryCommandQueues.Where(q => q.ControllerId == controllerId).ToList();
            rtn = PopulateControllerNames(rtn, dataContext);

            return rtn;
        }

        /// <summary>
        /// This is a helper method that is used in the Enumerate(...) methods.
        /// Retrieves and populates the controller names of the queue entries that have been read.
        /// </summary>
        /// <param name="sourceList">The source list of queue entries to be populated.</param>
        /// <param name="dataContext">Data context</param>
        /// <returns></returns>
        private static List<MercuryCommandQueue> PopulateControllerNames(List<MercuryCommandQueue> sourceList, PremisysDataContext dataContext)
        {
            // Get node identifiers and names.
            var nodes = from n in dataContext.Nodes where n.NameSpace_ID == (Int16)NamespaceIdValue.Panels select new { ControllerId = n.Node_ID, Name = n.Name };
            // A single query loads all panel names instead of one query per entry. ToDictionary
            // throws if two panel nodes share a Node_ID.
            Dictionary<Int16, String> supplementalData = nodes.ToDictionary(c => c.ControllerId, c => c.Name);

            foreach (MercuryCommandQueue entry in sourceList)
            {
                // An entry whose controller has no panel node gets the placeholder name, never
                // null.
                if (supplementalData.ContainsKey(entry.ControllerId))
                {
                    entry.ControllerName = supplementalData[entry.ControllerId];
                }
                else
                {
                    entry.ControllerName = UNKNOWN_CONTROLLER_NAME;
                }
            }

            // Returns the same list instance, changed in place.
            return sourceList;
        }

        /// <summary>
        /// Read the specified entry from the command queue table.
        /// </summary>
        /// <returns>The queued command</returns>
        public static MercuryCommandQueue Read(Int64 queueIndex)
        {
            MercuryCommandQueue rtn = new MercuryCommandQueue();

            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                rtn = Read(queueIndex, dataContext);
            }

            return rtn;
        }

        /// <summary>
        /// Read the specified command queue entry
        /// </summary>
        /// <returns>The queued command</returns>
        public static MercuryCommandQueue Read(Int64 queueIndex, PremisysDataContext dataContext)
        {
            // Create the list.
            List<MercuryCommandQueue> rtn = new List<MercuryCommandQueue>();

            rtn = dataContext.MercuryCommandQueues.Where(q => q.QueueIdx == queueIndex).ToList();
            rtn = PopulateControllerNames(rtn, dataContext);

            // Returns null when no entry has this index. QueueIdx is the primary key, so at most
            // one row matches.
            return rtn.FirstOrDefault();
        }

        /// <summary>
        /// Delete an element in the command queue
        /// </summary>
        /// <param name="queueIndex">Queue index of the command in the queue</param>
        public static void Delete(Int64 queueIndex)
        {
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // An Int64 argument selects this delete of one entry; an Int16 argument selects
                // the delete of every entry for a controller.
                MercuryCommandQueue.Delete(queueIndex, dataContext);
            }
        }

        /// <summary>
        /// Delete an element in the command queue
        /// </summary>
        /// <param name="queueIndex">Queue index of the command in the queue</param>
        public static void Delete(Int64 queueIndex, PremisysDataContext dataContext)
        {
            // The stored procedure runs on this call, with no SubmitChanges needed. Entities this
            // context already loaded stay in its cache.
            dataContext.ID_MercuryCommandQueueDeleteByIndex(queueIndex);
        }

        /// <summary>
        /// Delete all of the commands in the Mercury command queue that are associated with a specific Mercury Panel.
        /// </summary>
        /// <param name="controllerId"></param>
        public static void Delete(Int16 controllerId)
        {
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                dataContext.ID_MercuryCommandQueueDeleteByController(controllerId);
            }
        }

        /// <summary>
        /// Returns the hash code for this instance.
        /// </summary>
        /// <returns>Hash code for this instance.</returns>
        public override int GetHashCode()
        {
            // Insert assigns QueueIdx and so changes the hash. An entry must not sit in a
            // hash-based collection across its insert.
            return this.QueueIdx.GetHashCode();
        }

        /// <summary>
        /// Returns a value indicating whether this instance is equal to a specified object.
        /// </summary>
        /// <param name="obj">An object to compare to this instance.</param>
        /// <returns>true if obj is a MercuryCommandQueue and its value is the same as this instance; otherwise, false.</returns>
        public override bool Equals(Object obj)
        {
            Boolean equal = false;
            if (obj != null && obj is MercuryCommandQueue)
            {
                MercuryCommandQueue object2Compare = (MercuryCommandQueue)obj;
                // Entries not yet inserted all have QueueIdx 0, so they compare equal to one
                // another.
                equal = (object2Compare.QueueIdx == this.QueueIdx);
            }
            return equal;
        }

        public MercuryCommandQueue()
        {
        }

        /// <summary>Where the command stands in the queue (QueueStatus: assigned, retry, ...).</summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(DbType="TinyInt NOT NULL")]
        public byte Status { get; set; }

        /// <summary>
        /// Identity key assigned by the database. AutoSync copies it back after insert, which gives
        /// Create's result its index.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_QueueIdx", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
        public long QueueIdx
        {
            get
            {
                return this._QueueIdx;
            }
            set
            {
                if ((this._QueueIdx != value))
                {
                    this.SendPropertyChanging();
                    this._QueueIdx = value;
                    this.SendPropertyChanged("QueueIdx");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DateQueued", DbType="DateTime NOT NULL")]
        public System.DateTime DateQueued
        {
            get
            {
                return this._DateQueued;
            }
            set
            {
                if ((this._DateQueued != value))
                {
                    this.SendPropertyChanging();
                    this._DateQueued = value;
                    this.SendPropertyChanged("DateQueued");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ControllerId", DbType="SmallInt NOT NULL")]
        public short ControllerId
        {
            get
            {
                return this._ControllerId;
            }
            set
            {
                if ((this._ControllerId != value))
                {
                    this.SendPropertyChanging();
                    this._ControllerId = value;
                    this.SendPropertyChanged("ControllerId");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CommandNumber", DbType="SmallInt NOT NULL")]
        public short CommandNumber
        {
            get
            {
                return this._CommandNumber;
            }
            set
            {
                if ((this._CommandNumber != value))
                {
                    this.SendPropertyChanging();
                    this._CommandNumber = value;
                    this.SendPropertyChanged("CommandNumber");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CommandDetails", DbType="NVarChar(2000)")]
        public string CommandDetails
        {
            get
            {
                return this._CommandDetails;
            }
            set
            {
                if ((this._CommandDetails != value))
                {
                    this.SendPropertyChanging();
                    this._CommandDetails = value;
                    this.SendPropertyChanged("CommandDetails");
                }
            }
        }

        /// <summary>
        /// Fixed-length Binary(2000): SQL Server pads shorter data with zero bytes up to 2000, so
        /// data read back can be longer than what was queued. The column is excluded from the
        /// update concurrency check.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CommandData", DbType="Binary(2000) NOT NULL", CanBeNull=false, UpdateCheck=UpdateCheck.Never)]
        public System.Data.Linq.Binary CommandData
        {
            get
            {
                return this._CommandData;
            }
            set
            {
                if ((this._CommandData != value))
                {
                    this.SendPropertyChanging();
                    this._CommandData = value;
                    this.SendPropertyChanged("CommandData");
                }
            }
        }

        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Must be raised before a field changes so LINQ to SQL can record the original value.
        /// </summary>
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
	}
}
