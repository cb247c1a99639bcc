/*
 * Loads and manages the CardFormat business objects listed under one access tree node. It follows
 * the same pattern as the other access collections. Read fills the list from the ID_CardFormatRead
 * stored procedure. The parent-based constructor calls Create when the read leaves the timestamp
 * sentinel untouched, and AddChild appends a CardFormat under the next free CardFormat_ID. No
 * MenuMask override appears here, so menu visibility comes from the base class.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.AdminToolbar.AccessTreeControl;

namespace TelmeVan.AccessUI
{
    public class CardFormatCollection : AccessBOCollection
    {
        #region -- Constructors --

        /// <summary>
        /// Tree-node constructor: reads only, with no Create fallback.
        /// </summary>
        public CardFormatCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public CardFormatCollection(int Parent_ID, object Parent)
            : base(Parent_ID, Parent)
        {
            // The sentinel written here is what the comparison after Read tests, so it must be set
            // before Read.
            Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
            Read();
            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
            {
                Create();
            }
        }
        #endregion

        #region -- Properties --

        public CardFormat this[int index]
        {
            get
            {
                return (CardFormat)List[index];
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
            CardFormat cardFormat = null;

            try
            {
                int index = -1;
                // A result of -1 leaves cardFormat null, so callers get null and the list is
                // unchanged.
                index = FindNextDatabaseID("CardFormat", "CardFormat_ID");
                if (index != -1)
                {
                    cardFormat = new CardFormat(index, this);
                    this.Add(cardFormat);
                }
            }
            catch (IDDataException e5)
            {
                // Rethrown only when the application handler returns true; otherwise null or the
                // new object is returned.
                if (AppContext.One.ExHandler.Handle(e5))
                {
                    throw;
                }
            }
            catch (Exception e6)
            {
                // Unexpected exceptions are traced and wrapped in AccessAddChildException before
                // being offered to the handler.
                e6.WriteToTrace();
                IDDataException e7 = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, e6);
                if (AppContext.One.ExHandler.Handle(e7))
                {
                    throw e7;
                }
            }

            return cardFormat;
        }
        #endregion

        #region -- Protected methods --
        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            SqlCommand cmdCardFormatRead = new SqlCommand("ID_CardFormatRead", connection);
            cmdCardFormatRead.CommandType = System.Data.CommandType.StoredProcedure;

            SqlParameter param = new SqlParameter("@CardFormat_ID", System.Data.SqlDbType.SmallInt);
            // The ID parameter is always -1 here, so one call returns the full set of CardFormat
            // rows.
            param.SetInt(-1);
            cmdCardFormatRead.Parameters.Add(param);

            using (SqlDataReader dr = cmdCardFormatRead.ExecuteReader())
            {
                while (dr.Read())
                {
                    // Each row becomes one CardFormat; Convert.ToBoolean throws on a DBNull Active
                    // value, which would abort the whole read inside the using block.
                    Add(new CardFormat(
                            dr["CardFormat_ID"].GetInt(),
                            dr["FacilityCode"].GetInt(),
                            dr["CardholderIDOffset"].GetInt(),
                            dr["Function_ID"].GetInt(),
                            dr["Value8"].GetInt(),
                            dr["Value9"].GetInt(),
                            dr["Value10"].GetInt(),
                            dr["Value11"].GetInt(),
                            dr["Value12"].GetInt(),
                            dr["Value13"].GetInt(),
                            dr["Value14"].GetInt(),
                            dr["Value15"].GetInt(),
                            dr["Value16"].GetInt(),
                            dr["Value17"].GetInt(),
                            dr["Value18"].GetInt(),
                            dr["Value19"].GetInt(),
                            Convert.ToBoolean(dr["Active"]),
                            this
                    ));
                }
            }
        }
        #endregion
    }
}
