/*
 * Loads and manages the CardDatabase business objects listed under one access tree node. Both
 * constructors fill the collection through Read. The parent-based constructor also calls Create
 * when that read leaves Modified_TimeStamp at its sentinel start value. ReadCollectionObjects
 * turns each row of the ID_CardDatabaseRead stored procedure into a CardDatabase owned by this
 * collection, and AddChild appends a new one under the next free CardDatabase_ID. MenuMask decides
 * which tree menu actions are offered, from whether the collection is empty.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.AdminToolbar.AccessTreeControl;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    public class CardDatabaseCollection : AccessBOCollection
    {
        #region -- Constructors --

        /// <summary>
        /// Tree-node constructor: it only reads, and never calls Create even when nothing is found.
        /// </summary>
        public CardDatabaseCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public CardDatabaseCollection(int Parent_ID, object Parent)
            : base(Parent_ID, Parent)
        {
            // Seeds the sentinel so the check after Read can tell whether reading changed the
            // timestamp; without it the comparison would test whatever value the base constructor
            // left.
            Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
            Read();
            // Create runs only when Modified_TimeStamp still equals the sentinel after Read.
            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
            {
                Create();
            }
        }
        #endregion

        #region -- Properties --

        public override int MenuMask
        {
            get
            {
                int mask = 0;

                // With no entries, Rename and Edit are hidden, their two values added together;
                // once any entry exists the mask becomes AlwaysVisible.
                if (Count == 0)
                {
                    mask = (int)ObjectVisibility.HideFromRename + (int)ObjectVisibility.HideFromEdit;
                }
                else
                {
                    mask = (int)ObjectVisibility.AlwaysVisible;
                }

                return mask;
            }
        }

        public CardDatabase this[int index]
        {
            get
            {
                // A non-CardDatabase item in List makes this cast throw InvalidCastException.
                return (CardDatabase)List[index];
            }
            set
            {
                List[index] = value;
            }
        }
        #endregion

        #region -- Public methods --

        public override object AddChild()
        {
            CardDatabase cardDatabase = null;

            try
            {
                int index = -1;
                // -1 means no ID was allocated; then nothing is added and null is returned.
                index = FindNextDatabaseID("CardDatabase", "CardDatabase_ID");
                if (index != -1)
                {
                    cardDatabase = new CardDatabase(index, this);
                    this.Add(cardDatabase);
                }
            }
            catch (IDDataException e5)
            {
                // Data-layer exceptions are passed to the application handler and rethrown
                // unchanged only when it returns true; otherwise the method falls through and
                // returns whatever cardDatabase holds.
                if (AppContext.One.ExHandler.Handle(e5))
                {
                    throw;
                }
            }
            catch (Exception e6)
            {
                // Any other exception is traced, then wrapped in AccessAddChildException with the
                // original as inner exception, and thrown only if the handler returns true.
                e6.WriteToTrace();
                IDDataException e7 = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, e6);
                if (AppContext.One.ExHandler.Handle(e7))
                {
                    throw e7;
                }
            }

            return cardDatabase;
        }

        #endregion

        #region -- Protected methods --
        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            SqlCommand cmdCardDatabaseRead = new SqlCommand("ID_CardDatabaseRead", connection);
            cmdCardDatabaseRead.CommandType = System.Data.CommandType.StoredProcedure;

            SqlParameter param = new SqlParameter("@CardDatabase_ID", System.Data.SqlDbType.SmallInt);
            // Every read of the whole collection sends -1 as @CardDatabase_ID.
            param.SetInt(-1);
            cmdCardDatabaseRead.Parameters.Add(param);

            // The reader is disposed when the loop ends or throws; each row adds one CardDatabase
            // with this collection as its parent.
            using (SqlDataReader dr = cmdCardDatabaseRead.ExecuteReader())
            {
                while (dr.Read())
                {
                    Add(new CardDatabase(
                        dr["CardDatabase_ID"].GetInt(),
                        dr["NumberOfCards"].GetInt(),
                        dr["AccessLevelsPerCard"].GetShort(),
                        dr["PinDigits"].GetShort(),
                        dr["StoreIssueCode"].GetShort(),
                        dr["StoreAntipassbackLoc"].GetShort(),
                        dr["StoreActivationDate"].GetShort(),
                        dr["StoreExpirationDate"].GetShort(),
                        dr["StoreVacationDate"].GetShort(),
                        dr["StoreUpgradeDate"].GetShort(),
                        dr["NumberOfUserLevels"].GetShort(),
                        dr["StoreUseLimit"].GetShort(),
                        dr["SupportTimedAntipassback"].GetShort(),
                        dr["PrecisionAccessTimezones"].GetShort(),
                        dr["StoreAssetGroups"].GetShort(),
                        dr["HostResponseTimeout"].GetShort(),
                        dr["MxmUserType"].GetShort(),
                        SqlParamHelper.GetBool(dr["UserDefined"], false),
                        dr["EncodedCardLength"].GetShort(),
                        dr["AccessExceptionList"].GetShort(),
                        this
                    ));
                }
            }
        }
        #endregion
    } 
}
