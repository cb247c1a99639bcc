/*
 * Maps dbo.NdeGatewayAssociations rows for LINQ to SQL, each linking a gateway to a device
 * identified by node and namespace. All three short columns together form the primary key, none is
 * generated by the database, and each setter raises PropertyChanging before and PropertyChanged
 * after a real change, skipping equal values. ACR_ID is an unmapped, read-only view of
 * Device_Node_ID.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.ComponentModel;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    
    
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.NdeGatewayAssociations")]
    public class NdeGatewayAssociation : INotifyPropertyChanging, INotifyPropertyChanged
    {
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        
        private short _Gateway_ID;
        
        private short _Device_Node_ID;
        
        private short _Device_NameSpace_ID;
        
        public NdeGatewayAssociation()
        {
        }

        /// <summary>The reader (ACR) a reader device is linked as: its device node.</summary>
        public short ACR_ID
        {
            // Has no column attribute and no setter, so it is never saved and raises no change
            // events of its own; listeners see it change only through the Device_Node_ID notices.
            get { return Device_Node_ID; }
        }
        
        /// <summary>
        /// IsPrimaryKey appears on all three columns, so a row is identified only by the full
        /// triple: rows with gateway 3 and node 5 are different if their namespaces are 1 and 2.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Gateway_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short Gateway_ID
        {
            get
            {
                return this._Gateway_ID;
            }
            set
            {
                // Assigning an equal value, such as 3 over 3, skips both events.
                if ((this._Gateway_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Gateway_ID = value;
                    this.SendPropertyChanged("Gateway_ID");
                }
            }
        }
        
        /// <summary>
        /// Because this is part of the key, changing it on a tracked object changes which row the
        /// object stands for.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Device_Node_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short Device_Node_ID
        {
            get
            {
                return this._Device_Node_ID;
            }
            set
            {
                if ((this._Device_Node_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Device_Node_ID = value;
                    this.SendPropertyChanged("Device_Node_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Device_NameSpace_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short Device_NameSpace_ID
        {
            get
            {
                return this._Device_NameSpace_ID;
            }
            set
            {
                if ((this._Device_NameSpace_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Device_NameSpace_ID = value;
                    this.SendPropertyChanged("Device_NameSpace_ID");
                }
            }
        }
        
        public event PropertyChangingEventHandler PropertyChanging;
        
        public event PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// The same empty-name argument is passed for every property, so the changing notice does
        /// not name which of the three is about to change.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }
        
        /// <summary>
        /// The name passed in is the literal property name used by each setter.
        /// </summary>
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
