/*
 * Holds the holiday list, loaded through the ID_HolidayRead procedure. New holidays take the next
 * free database id. Edits are written back with Update only after the properties dialog returns
 * OK. The parent-id constructor creates the collection's own record when Read finds none.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.BusinessRules;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
	public class HolidayCollection : AccessBOCollection
	{
		public HolidayCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			Read();
		}

		// Defines Masked (enabled) Menus for HolidayCollection.
		public override int MenuMask
		{
			get
			{
				// The flags are added together: New and Download always, and Delete only when at
				// least one holiday exists.
				int iMenuMask = 0;
				if(Count == 0)
					iMenuMask = (int) AccessBO.MenuValue.New + 
						(int) AccessBO.MenuValue.Download;
				else 
					iMenuMask = (int) AccessBO.MenuValue.New + 
						(int) AccessBO.MenuValue.Download + 
						(int) AccessBO.MenuValue.Delete; 
				return iMenuMask;
			}
		}

		// Typed accessor
		public new Holiday this[int index]
		{
			get{return (Holiday)List[index];}
			set { List[index] = value; }
		}

		public HolidayCollection(int Parent_ID,object Parent):
			base(Parent_ID,Parent,null)
		{
			// The sentinel timestamp shows whether Read found a stored record; if Read leaves it
			// unchanged, Create runs.
			Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
			Read(); // Parent data read from DataBase
			if(Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
				Create(); // No data found insert parent data into database
		}

		/// <summary>Creates a new Holiday and adds it to the collection.</summary>
		/// <returns>The new Holiday object created.</returns>
		public override object AddChild()
		{
			Holiday newH = null;

			try
			{
				int id = -1;

				// -1 means no free id, so null is returned. IDDataException is rethrown only when
				// the handler asks; anything else is traced, wrapped and handled the same way.
				id = FindNextDatabaseID("Holiday", "Holiday_ID");
				if(id != -1)
				{
					newH = new Holiday(id, this);
					Add(newH);
				}
			}
			catch (IDDataException idEx)
			{
				if (AppContext.One.ExHandler.Handle(idEx))
				{
					throw;
				}
			}
			catch(Exception ex)
			{
                ex.WriteToTrace();
				AccessAddChildException idOpEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
				if (AppContext.One.ExHandler.Handle(idOpEx))
				{
					throw idOpEx;
				}
			}
			return newH;

		}

		// Loads Holidays from SQL Server
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			SqlCommand command = new SqlCommand("ID_HolidayRead", connection);
			command.CommandType = System.Data.CommandType.StoredProcedure;

			// Only @Holiday_ID is sent, as -1, with no parent filter; the date column goes through
			// Convert.ToDateTime.
			System.Data.SqlClient.SqlParameter parameterId = new System.Data.SqlClient.SqlParameter("@Holiday_ID", System.Data.SqlDbType.SmallInt);
			Data.SqlClient.SqlParamHelper.SetInt(parameterId,-1);
			command.Parameters.Add(parameterId);

			using (SqlDataReader dataReader = command.ExecuteReader())
			{
				while (dataReader.Read())
				{
					Add(new Holiday(Data.SqlClient.SqlParamHelper.GetInt(dataReader["Holiday_ID"]),
						Data.SqlClient.SqlParamHelper.GetInt(dataReader["DayMask"]),
						Data.SqlClient.SqlParamHelper.GetInt(dataReader["Duration"]),
						Convert.ToDateTime(dataReader["Holiday_Date"]),
						this)); 
				}
			}
		}

		// Overrides default created in base class to deal with unique rules for Holiday
		public override DialogResult PropertiesDialog(ImageList MasterList)
		{
			DialogResult result = DialogResult.Cancel;

			try
			{
				PropertiesBase pDlg = new HolidayCollectionProperties(this);
				pDlg.MasterImageList = MasterList;
				result = pDlg.ShowDialog();
				// Only OK writes the edits back. A Cancel caused by a data error rethrows that
				// error into the handlers below, where non-IDDataException errors are wrapped as
				// AccessUIException.
				if (result == DialogResult.OK)
				{
					Update();
				}
				else if (result == DialogResult.Cancel && pDlg.DataExceptionOccurred)
				{
					throw pDlg.DataException;
				}
			}
			catch (IDDataException idEx)
			{
				if (AppContext.One.ExHandler.Handle(idEx))
				{
					throw;
				}
			}
			catch(Exception ex)
			{
                ex.WriteToTrace();
				AccessUIException idUiEx = new AccessUIException("Error occurred on collection Properties dialog.", ex);
				if (AppContext.One.ExHandler.Handle(idUiEx))
				{
					throw idUiEx;
				}
			}
			return result;
		}
	}
}
