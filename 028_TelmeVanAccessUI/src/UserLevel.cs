/*
 * Represents one user level as a business object stored through stored procedures on the system
 * database. The link-node constructor reads the level, while the id-plus-parent constructor reads
 * it or creates it when absent. Create inserts the row, sets a standard name and description from
 * the parent's child name, calls the base create and links the level under the parent's tree node.
 * isEditMode starts true, Create clears it, and GetPropertiesDialog hands it to the properties
 * dialog before setting it back to true.
 */
using System;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    #region User Level

    public class UserLevel : AccessBO
    {   // An assumption is that Id and UserLevel_ID are the same. Don't try and go
        // creating your own id!

        #region Public properties
        public int UserLevel_ID
        {  get { return m_UserLevel_ID; }
        }

        /// <summary>
        /// Hides the base Parent with a typed view; the cast throws if the base parent is another
        /// type.
        /// </summary>
        public new UserLevelCollection Parent
        {
            get { return (UserLevelCollection)(base.Parent); }
        }
        #endregion

        /// <summary>
        /// Holds -1 until a constructor copies in the id.
        /// </summary>
        private int m_UserLevel_ID = -1;

        public UserLevel(LinkNode linkNode)
            : base(linkNode)
        {
            m_UserLevel_ID = linkNode.Id;
            Read();
        }

        public UserLevel(int DB_ID, object Parent)
            : base(DB_ID, Parent)
        {   m_UserLevel_ID = DB_ID;
            // Checked only after the base constructor has already received Parent.
            AssertArgumentNotNull(Parent, "Parent");
            ReadCreateIfAbsent();
        }

        public override void Create()
        {
            try
            {
                // Cleared so that the next properties dialog opens in non-edit mode.
                isEditMode = false;

                using (SqlConnection cnn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_UserLevelCreate", cnn);
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    SqlParamHelper.SetInt(cmd, UserLevel_ID, "@UserLevel_ID", System.Data.SqlDbType.SmallInt);

                    cnn.Open();
                    cmd.ExecuteNonQuery();
                }
                // Runs before base.Create, so the standard name and description are already set
                // when it runs.
                SetStandardNameAndDescription(Parent.ChildName, UserLevel_ID);

                base.Create();

                AssociateLinkNode(Parent.Link, TreeType.UserLevels, false);
            }
            catch (Exception exception)
            {
                HandleCreateException(exception);
            }
        }

        public override void Read()
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_UserLevelRead", cnn);
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    SqlParameter p_UserLevelID = new SqlParameter("@UserLevel_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(p_UserLevelID, m_UserLevel_ID);
                    cmd.Parameters.Add(p_UserLevelID);

                    cnn.Open();
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        // When no row comes back, base.Read is skipped and no error is raised.
                        if (rdr.Read())
                        {
                            base.Read();
                        }
                    }
                }
            }
            catch (TelmeVan.Data.ReadDataException ex)
            {
                // The handler decides: the exception is rethrown as-is only if Handle returns
                // true, otherwise it is swallowed.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();

                // Any other failure is traced, wrapped in a ReadDataException naming the concrete
                // type, and thrown only if the handler asks for it.
                TelmeVan.Data.ReadDataException dataEx = new TelmeVan.Data.ReadDataException(ex,
                    Constant.ExceptionFailAccessBoRead, GetType().Name);
                if (AppContext.One.ExHandler.Handle((Exception)dataEx))
                {
                    throw dataEx;
                }
            }
        }

        public override void Delete()
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_UserLevelDelete", cnn);
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    SqlParamHelper.SetInt(cmd, UserLevel_ID, "@UserLevel_ID", System.Data.SqlDbType.SmallInt);

                    cnn.Open();
                    cmd.ExecuteNonQuery();
                }

                // Base delete runs only after the procedure succeeds, and failures from either
                // step go to HandleDeleteException.
                base.Delete();
            }
            catch (Exception exception)
            {
                HandleDeleteException(exception);
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {   UserLevelProperties diag = new UserLevelProperties(this, isEditMode);
            // Only the first dialog after Create receives false; every later one receives true.
            isEditMode = true;
            return diag;
        }

        bool isEditMode = true;
    }

    #endregion
}
