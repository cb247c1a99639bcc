/*
 * Maps rows of dbo.HardwareTemplate for LINQ to SQL and wraps three PremisysDataContext calls:
 * ID_HardwareTemplateRead, ID_HardwareTemplateDelete and ID_HardwareTemplateCreateUpdate. Each
 * static method opens its own context on the system connection string and disposes it before
 * returning, so callers share no connection or context between calls. The properties only store
 * column values and raise no change events.
 */
using System;
using System.Linq;

namespace TelmeVan.Premisys
{
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.HardwareTemplate")]
    public class HardwareTemplate
    {
        private System.Nullable<short> _NameSpace_ID;

        private string _UI_ID;

        private System.Nullable<short> _Node_ID;

        private System.Nullable<int> _SioTypeFlag;

        /// <summary>READ - Executes ID_HardwareTemplateRead</summary>
        public static ID_HardwareTemplateReadResult Read(int namespaceId, int? sioTypeFlag = null)
        {
            // Stays null when the call yields no rows, because FirstOrDefault returns the default
            // for an empty sequence.
            ID_HardwareTemplateReadResult result = null;
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // FirstOrDefault runs the call inside the using block, so the row is read before
                // the context is disposed. The int is narrowed to short, so a value outside
                // -32768..32767 is not kept; in an unchecked build 40000 becomes -25536.
                result = db.ID_HardwareTemplateRead((short)namespaceId, sioTypeFlag).FirstOrDefault();
            }
            return result;
        }

        /// <summary>CLEARDEFAULT - Executes ID_HardwareTemplateDelete</summary>
        public static void ClearDefault(short namespaceId, short nodeId)
        {
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The return value of the call is discarded.
                db.ID_HardwareTemplateDelete(namespaceId, nodeId);
            }
        }

        /// <summary>SETDEFAULT - Executes ID_HardwareTemplateCreateUpdate</summary>
        public static void SetDefault(short namespaceId, short nodeId, int? sioTypeFlag = null)
        {
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // A null sioTypeFlag is passed on as null rather than given a value here.
                db.ID_HardwareTemplateCreateUpdate(namespaceId, nodeId, sioTypeFlag);
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt")]
        public System.Nullable<short> NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                // The field is written only when the value differs; two nulls compare equal, so
                // setting null over null does nothing.
                if ((this._NameSpace_ID != value))
                {
                    this._NameSpace_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt")]
        public System.Nullable<short> Node_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SioTypeFlag", DbType="Int")]
        public System.Nullable<int> SioTypeFlag
        {
            get
            {
                return this._SioTypeFlag;
            }
            set
            {
                if ((this._SioTypeFlag != value))
                {
                    this._SioTypeFlag = value;
                }
            }
        }
    }

}
