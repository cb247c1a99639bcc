/*
 * Holds the access areas under one tree node and reads, adds and deletes them. Both constructors
 * load the list at once, one through Read and the other through ReadCreateIfAbsent.
 * ReadCollectionObjects runs a stored procedure on the given connection and turns each row into an
 * AccessArea owned by this collection. AddChild takes the next free database id before it builds a
 * new area. Errors from AddChild and DeleteDialog go to the shared exception handler, whose answer
 * decides whether they are thrown again.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using Windows = TelmeVan.AccessUI.Helper.Windows;

namespace TelmeVan.AccessUI {

    public class AccessAreaCollection : AccessBOCollection
    {

        public AccessAreaCollection(TelmeVan.Access.Common.LinkNode nodeCurrent, int maxIndex) 
			: base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public AccessAreaCollection(int databaseId, object parent) 
			: base(databaseId, parent, null)
        {
            ReadCreateIfAbsent();
        }

        #region properties

        public AccessArea this[int index]
        {
            // The cast throws InvalidCastException if the list holds an item that is not an
            // AccessArea.
            get { return (AccessArea) List[index]; }
            set { List[index] = value; }
        }


        public override int MenuMask
        {
            get {
				int mask = 0;
				// An empty collection gives 3 and any non-empty one gives 7, so the 4 bit is set
				// only when there are items.
				if ( this.Count == 0 ) 
				{
					mask = 3;
				}
				else 
				{
					mask = 7;
				}
				return mask;
            }
        }
        #endregion

        public override object AddChild()
        {
			AccessArea accessArea = null;

			try
			{
				int nextDatabaseId = AccessBOCollection.FindNextDatabaseID("AccessArea", "AccessArea_ID");
				// A result of -1 means no id was found, so nothing is built or added and the
				// method returns null.
				if (nextDatabaseId != -1) 
				{
					accessArea = new AccessArea(nextDatabaseId, this);
					Add(accessArea);
				}
			}
			catch (IDDataException idEx)
			{
				// A bare throw keeps the original stack trace of the id error.
				if (AppContext.One.ExHandler.Handle(idEx)) 	{throw;}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				AccessAddChildException aEx = new AccessAddChildException
					(Access.Common.Constant.ExceptionFailAccessBoCollectionAddChild, ex);
				if (AppContext.One.ExHandler.Handle(aEx)) 	{throw aEx;}
			}
			// This can be null when no id was found or when the handler swallowed an error.
			return accessArea;
        }

        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            SqlCommand command = new SqlCommand("ID_AccessAreaRead", connection);
            command.CommandType = CommandType.StoredProcedure;
            SqlParameter key = new SqlParameter("@AccessArea_ID", SqlDbType.SmallInt);
			SqlParamHelper.SetInt(key, -1);
            command.Parameters.Add(key);
            using (SqlDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    // Each column goes to the AccessArea constructor by position, so a change in
                    // that constructor's parameter order must be matched here.
                    Add(new AccessArea
                            (	SqlParamHelper.GetInt(reader["AccessArea_ID"])
                                , SqlParamHelper.GetInt(reader["Multi_Occupancy"])
                                , SqlParamHelper.GetInt(reader["AccessAreaMode_ID"])
                                , SqlParamHelper.GetInt(reader["Occupancy_Control_Enable"])
                                , SqlParamHelper.GetInt(reader["Occupancy_Set"])
                                , SqlParamHelper.GetInt(reader["Occupancy_Max"])
                                , SqlParamHelper.GetInt(reader["Occupancy_Up"])
                                , SqlParamHelper.GetInt(reader["Occupancy_Down"])
                                , SqlParamHelper.GetShort(reader["Flags"])
                                , SqlParamHelper.GetBool(reader["MusterZone"], false)
                                , this));
                }
            }
        }

        public override DeleteDialogResult DeleteDialog()
        {
			DeleteDialogResult deleteDialogResult = new DeleteDialogResult();
			try
			{
				using( ComponentCollectionDeletionForm form = new ComponentCollectionDeletionForm(this) )
				{
					// The deletion form is shown only when related items are listed, and children
					// are deleted only if the user confirms with OK.
					if (form.RelatedItemsView.Rows.Count > 0)
					{
						form.ShowDialog();
                        deleteDialogResult = form.DeleteDialogResult;
						if (deleteDialogResult.Result == DialogResult.OK)
						{
							DeleteChildren();
						}
					}
					else
					{
						// With no related items, the base class handles the deletion dialog.
						deleteDialogResult = base.DeleteDialog();
					}
				}
			}
			catch (DeleteDataException dEx)
			{
				if (AppContext.One.ExHandler.Handle(dEx)) {throw;}
			}
			catch (Exception ex)
			{
				// The collection's type name is passed as the format argument of the failure
				// message.
				DeleteDataException dEx = new DeleteDataException
					(	ex,
						Access.Common.Constant.ExceptionFailAccessBoDelete,
						new object[] {this.GetType().Name}
					);
				if (AppContext.One.ExHandler.Handle(dEx)) {throw dEx;}
			}
			return deleteDialogResult;
        }

    } //end class AccessAreaCollection
}
