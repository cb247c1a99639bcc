/*
 * Holds one channel type record, an integer ID and a name, and hands saving and deleting to its
 * ServicesChannelTypeManager. It can be built from explicit values, from an SqlDataReader or from
 * a DataRow; the last two fill the fields through SetState, which reads the columns
 * ServicesChannelType_ID and Name. An object built with only a context has ID -1 and a null name
 * until a save gives it a key. Save and Delete call AssertManager first, so Manager must be
 * assigned before either is used.
 */
using TelmeVan.Collections.Generic;
using TelmeVan.Data.SqlClient;
using TelmeVan.ObjectItems;

namespace TelmeVan.Services.Meta
{
    /// <summary>
    /// Summary description for ServicesChannelType.
    /// </summary>
    public class ServicesChannelType : ServicesUnparentedMetaMemberBase, IShortCaption_get
    {
        #region Data

        private int _servicesChannelType_ID;
        private string _name;
        #endregion

        #region Ctors

        public ServicesChannelType(
            IServicesMetaContext context,
            int servicesChannelType_ID,
            string name)
            : base(context)
        {
            _servicesChannelType_ID = servicesChannelType_ID;
            _name = name;
        }

        /// <summary>
        /// Unsaved form: ID -1 and a null name. ServicesChannelTypeManager.CreateUnsaved builds
        /// members this way.
        /// </summary>
        public ServicesChannelType(IServicesMetaContext context)
            : this(context, -1, null)
        {
        }

        public ServicesChannelType(IServicesMetaContext context, System.Data.SqlClient.SqlDataReader reader)
            : base(context)
        {
            SetState(reader);
        }

        public ServicesChannelType(
            IServicesMetaContext context,
            System.Data.DataRow row)
            : base(context)
        {
            SetState(row);
        }
        #endregion

        #region Properties

        public int ServicesChannelType_ID
        {
            get { return _servicesChannelType_ID; }
        }

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        /// <summary>
        /// Get a short caption.
        /// </summary>
        public string ShortCaption
        {
            // Only the name, while Caption adds the key: ID 3 with name "Serial" gives
            // "ChannelType: ID=3 Serial".
            get { return Name; }
        }

        [System.ComponentModel.Localizable(false)]
        public override string Caption
        {
            get { return string.Format("ChannelType: ID={0} {1}", PrimaryKey, Name); }
        }

        /// <summary>
        /// Hides the inherited Manager with a typed one; the getter's cast throws
        /// InvalidCastException if a different manager type was stored in the base property.
        /// </summary>
        public new ServicesChannelTypeManager Manager
        {
            get { return (ServicesChannelTypeManager)base.Manager; }
            set { base.Manager = value; }
        }
        #endregion

        #region Methods

        public override void Save()
        {
            this.AssertManager();
            this.Manager.Save(this);
        }

        public override void Delete()
        {
            this.AssertManager();
            this.Manager.Delete(this);
        }
        #endregion

        #region Primary Key

        public override int PrimaryKey
        {
            get { return ServicesChannelType_ID; }
        }

        /// <summary>
        /// Replaces the ID, so PrimaryKey and the update and delete parameters built from it use
        /// the new key from then on.
        /// </summary>
        public override void SetPrimaryKeyFromSave(int key)
        {
            _servicesChannelType_ID = key;
        }
        #endregion

        #region SetState

        protected override void SetState(
            IIndexibleValue_get<string, object> provider)
        {
            // Column names must match the reader or row exactly, or the indexer lookup fails.
            _servicesChannelType_ID =
                SqlParamHelper.GetInt(provider["ServicesChannelType_ID"]);

            _name = SqlParamHelper.GetString(
                provider["Name"]);
        }
        #endregion

    }
}
