/*
 * Holds one constructor argument of a server service: its own ID, the ID of the owning
 * ServicesServerServices record, a type name, a value kept as text, and a description. Like the
 * channel type it can be built from values, a reader or a DataRow, with SetState reading the
 * columns ServicesConstructorArg_ID, ServicesServerServices_ID, DbType, Value and Description. Its
 * Parent is not stored here but read from its manager's Parent, so it reflects whatever parent the
 * manager has now. Save and Delete require a manager and are carried out by
 * ServicesConstructorArgManager.
 */
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Collections.Generic;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Services.Meta
{
    /// <summary>
    /// Summary description for ServicesConstructorArg.
    /// </summary>
    public class ServicesConstructorArg : ServicesParentedMetaMemberBase
    {
        #region Data

        private int _servicesConstructorArg_ID;
        /// <summary>
        /// Foreign key sent to the database on create and update; it is separate from Parent, which
        /// comes from the manager, so the two can disagree if either is changed.
        /// </summary>
        private int _servicesServerServices_ID;
        private string _dbTypeString;
        private string _valueString;
        private string _description;
        #endregion

        #region Ctors

        public ServicesConstructorArg(
            IServicesMetaContext context,
            int servicesConstructorArg_ID,
            int servicesServerServices_ID,
            string dbTypeString,
            string valueString,
            string description)
            : base(context)
        {
            _servicesConstructorArg_ID = servicesConstructorArg_ID;
            _servicesServerServices_ID = servicesServerServices_ID;
            _dbTypeString = dbTypeString;
            _valueString = valueString;
            _description = description;
        }

        /// <summary>
        /// Both IDs start at -1; ServicesConstructorArgManager.CreateUnsaved fills in the parent ID
        /// right after.
        /// </summary>
        public ServicesConstructorArg(IServicesMetaContext context)
            : this(context, -1, -1, null, null, null)
        {
        }

        public ServicesConstructorArg(IServicesMetaContext context, SqlDataReader reader)
            : base(context)
        {
            SetState(reader);
        }

        public ServicesConstructorArg(
            IServicesMetaContext context,
            DataRow row)
            : base(context)
        {
            SetState(row);
        }
        #endregion

        #region Properties

        public new ServicesConstructorArgManager Manager
        {
            get { return (ServicesConstructorArgManager)base.Manager; }
            set { base.Manager = value; }
        }

        /// <summary>
        /// Throws NullReferenceException when Manager is unset, because the base property reads
        /// Manager.Parent; returns null when the manager has no parent yet.
        /// </summary>
        public new ServicesServerServices Parent
        {
            get { return (ServicesServerServices)base.Parent; }
        }

        public int ServicesConstructorArg_ID
        {
            get { return _servicesConstructorArg_ID; }
        }

        public int ServicesServerServices_ID
        {
            get { return _servicesServerServices_ID; }
            set { _servicesServerServices_ID = value; }
        }

        /// <summary>
        /// Must name a System.TypeCode member, in any letter case, for the manager's
        /// GetObjectArgPackage to convert ValueString; otherwise that conversion throws.
        /// </summary>
        public string DbTypeString
        {
            get { return _dbTypeString; }
            set { _dbTypeString = value; }
        }

        public string ValueString
        {
            get { return _valueString; }
            set { _valueString = value; }
        }

        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        [System.ComponentModel.Localizable(false)]
        public override string Caption
        {
            get
            {
                // Example: ID 5, type Int32, value "8080", description "port" gives "Arg: ID=5
                // (Int32, 8080) 'port'".
                return
                    string.Format("Arg: ID={0} ({1}, {2}) '{3}'",
                    PrimaryKey, DbTypeString, ValueString, Description);
            }
        }
        #endregion

        #region Methods

        public override void Save()
        {
            AssertManager();
            Manager.Save(this);
        }

        public override void Delete()
        {
            AssertManager();
            Manager.Delete(this);
        }

        #endregion

        #region Primary Key

        public override int PrimaryKey
        {
            get { return ServicesConstructorArg_ID; }
        }

        public override void SetPrimaryKeyFromSave(int key)
        {
            _servicesConstructorArg_ID = key;
        }
        #endregion

        #region SetState

        protected override void SetState(
            IIndexibleValue_get<string, object> provider)
        {
            _servicesConstructorArg_ID =
                SqlParamHelper.GetInt(provider["ServicesConstructorArg_ID"]);

            _servicesServerServices_ID =
                SqlParamHelper.GetInt(provider["ServicesServerServices_ID"]);

            // The column names DbType and Value differ from the property names DbTypeString and
            // ValueString; the manager's parameters use @DbType and @Value to match.
            _dbTypeString =
                SqlParamHelper.GetString(provider["DbType"]);

            _valueString =
                SqlParamHelper.GetString(provider["Value"]);

            _description =
                SqlParamHelper.GetString(provider["Description"]);
        }
        #endregion

    }
}
