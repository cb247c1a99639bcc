/*
 * Maps dbo.Layouts rows, whose Layout column holds a badge layout as bytes, and turns that content
 * into an XDocument. The static LayoutXML(id) chains Read, which loads one row through a
 * short-lived PremisysDataContext, with the instance LayoutXML, which decodes Layout1 as UTF-8
 * text and parses it. Read returns null when no row matches, and decoding returns null for empty
 * content, so a null result can come from either step.
 */
using System;
using System.Xml.Linq;
using System.Linq;
using System.Collections.Generic;
using SKDPremisysLib;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using TKPremisysLib_v1_3;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.IO;

namespace TelmeVan.Premisys
{
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Layouts")]
    public class Layout : INotifyPropertyChanging, INotifyPropertyChanged
    {
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        private int _layout_id;

        private string _Name;

        private int _BadgeLogicID;

        private System.Data.Linq.Binary _Layout1;

        #region Static Properties and Methods

        public static List<Layout> Enumerate()
        {
            List<Layout> layouts;
            // The context lives only for the query, and ToList materializes every row, including
            // its Layout1 bytes, before disposal.
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                layouts = dataContext.Layouts.ToList();
            }
            return layouts;
        }
        
        public static Layout Read(Int32 layoutId)
        {
            Layout layout;
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Null when no row has this layout_id.
                layout = dataContext.Layouts.FirstOrDefault(l => l.layout_id == layoutId);
            }
            return layout;
        }

        public static XDocument LayoutXML(Int32 layoutId)
        {
            XDocument layoutDoc = null;
            // Read's context is already disposed here, and the decoding below needs no database
            // access because Layout1 was loaded with the row.
            Layout layout = Layout.Read(layoutId);
            if (layout != null)
            {
                layoutDoc = layout.LayoutXML();
            }
            return layoutDoc;
        }

        #endregion

        #region Instance Properties and Methods

        /// <summary>
        /// Properly decodes the binary data that is stored in the data context as A Badge Layout.
        /// </summary>
        /// <returns></returns>
        public XDocument LayoutXML()
        {
            // Create the document to be returned.
            XDocument layout = null;

            // Get the XML from the Layouts column.
            byte[] data = this.Layout1.ToArray();
            // Zero bytes yield null instead of parsing, since loading an empty document would
            // throw an XmlException.
            if (data.Length > 0)
            {
                // The storage is in a stream to preserve the encoding. Using a text reader will result in the encoding being lost.
                MemoryStream ms = new MemoryStream(data);
                // The bytes are always decoded as UTF-8 with byte-order-mark detection off, and
                // XDocument.Load reads the decoded characters, so an encoding named in the XML
                // declaration does not change how they are read; the buffer is sized to the data
                // length.
                TextReader tr = new StreamReader(ms, Encoding.UTF8, false, data.Length);
                layout = XDocument.Load(tr);
                // Closing the reader also closes the underlying MemoryStream.
                tr.Close();
            }

            return layout;
        } 
        
        #endregion

        public Layout()
        {
        }

        /// <summary>
        /// With IsDbGenerated and AutoSync.OnInsert, the database assigns layout_id and LINQ to SQL
        /// writes it back into this property after SubmitChanges inserts the row, so a new Layout
        /// carries 0 until then.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_layout_id", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
        public int layout_id
        {
            get
            {
                return this._layout_id;
            }
            set
            {
                if ((this._layout_id != value))
                {
                    this.SendPropertyChanging();
                    this._layout_id = value;
                    this.SendPropertyChanged("layout_id");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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
                    this.SendPropertyChanging();
                    this._Name = value;
                    this.SendPropertyChanged("Name");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogicID", DbType="Int NOT NULL")]
        public int BadgeLogicID
        {
            get
            {
                return this._BadgeLogicID;
            }
            set
            {
                if ((this._BadgeLogicID != value))
                {
                    this.SendPropertyChanging();
                    this._BadgeLogicID = value;
                    this.SendPropertyChanged("BadgeLogicID");
                }
            }
        }

        /// <summary>
        /// The column is named Layout but the property is Layout1 because a C# member cannot share
        /// its enclosing type's name. UpdateCheck.Never keeps this Image column out of optimistic
        /// concurrency checks, where SQL Server cannot compare image values.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Name="Layout", Storage="_Layout1", DbType="Image NOT NULL", CanBeNull=false, UpdateCheck=UpdateCheck.Never)]
        public System.Data.Linq.Binary Layout1
        {
            get
            {
                return this._Layout1;
            }
            set
            {
                if ((this._Layout1 != value))
                {
                    this.SendPropertyChanging();
                    this._Layout1 = value;
                    this.SendPropertyChanged("Layout1");
                }
            }
        }

        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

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
