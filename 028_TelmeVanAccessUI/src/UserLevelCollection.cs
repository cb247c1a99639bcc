/*
 * Holds the user levels under a node of the access settings tree and loads them all at
 * construction with the ID_UserLevelRead stored procedure. AddChild takes the next free
 * UserLevel_ID and appends a new level. PropertiesDialog edits the whole collection in one dialog
 * and calls Update only when it is confirmed. Both methods send failures to the application's
 * exception handler, which decides whether they are rethrown.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Data.SqlClient;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The user levels of the access settings tree.
    /// </summary>
    public class UserLevelCollection : AccessBOCollection
    {
        public UserLevelCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
            // Loads right away, so a new collection already reflects the table.
            Read();
        }

        /// <summary>
        /// Hides the base indexer to return UserLevel; the cast throws if the list holds any other
        /// type.
        /// </summary>
        public new UserLevel this[int index]
        {
            get { return (UserLevel)List[index]; }
            set { List[index] = value; }
        }

        /// <summary>Creates a new user level and adds it to the collection.</summary>
        public override object AddChild()
        {
            UserLevel newLevel = null;
            try
            {
                int id = FindNextDatabaseID("UserLevel", "UserLevel_ID");
                // An id of -1 means nothing is created, and the method returns null.
                if (id != -1)
                {
                    newLevel = new UserLevel(id, this);
                    Add(newLevel);
                }
            }
            catch (IDDataException idEx)
            {
                // Rethrown unchanged only when the handler asks. Otherwise newLevel is returned as
                // it stands, null if the failure came before construction.
                if (AppContext.One.ExHandler.Handle(idEx))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Other failures are traced and wrapped, so callers see a single exception type
                // for a failed add.
                var idOpEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
                if (AppContext.One.ExHandler.Handle(idOpEx))
                    throw idOpEx;
            }
            return newLevel;
        }

        /// <summary>Loads every user level (id -1).</summary>
        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            var command = new SqlCommand("ID_UserLevelRead", connection) { CommandType = CommandType.StoredProcedure };
            var parameterId = new SqlParameter("@UserLevel_ID", SqlDbType.SmallInt);
            SqlParamHelper.SetInt(parameterId, -1);
            command.Parameters.Add(parameterId);
            // Ids are collected first and levels built only after the reader is disposed, so
            // nothing else runs on the connection while the reader is open.
            var ids = new System.Collections.Generic.List<int>();
            using (SqlDataReader dataReader = command.ExecuteReader())
            {
                while (dataReader.Read())
                    ids.Add(SqlParamHelper.GetInt(dataReader["UserLevel_ID"]));
            }
            foreach (var id in ids)
                Add(new UserLevel(id, this));
        }

        /// <summary>The user levels are edited together in one dialog.</summary>
        public override DialogResult PropertiesDialog(ImageList masterList)
        {
            DialogResult result = DialogResult.Cancel;
            try
            {
                PropertiesBase dialog = new UserLevelCollectionProperties(this);
                dialog.MasterImageList = masterList;
                result = dialog.ShowDialog();
                // OK commits through Update. Cancel after a data error rethrows the dialog's
                // stored exception so the handlers below can deal with it.
                if (result == DialogResult.OK)
                    Update();
                else if (result == DialogResult.Cancel && dialog.DataExceptionOccurred)
                    throw dialog.DataException;
            }
            catch (IDDataException idEx)
            {
                if (AppContext.One.ExHandler.Handle(idEx))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Non-data failures are traced and wrapped before the handler sees them.
                var idUiEx = new AccessUIException("Error occurred on collection Properties dialog.", ex);
                if (AppContext.One.ExHandler.Handle(idUiEx))
                    throw idUiEx;
            }
            // Stays Cancel when the dialog failed before returning a result.
            return result;
        }
    }
}
