/*
 * Holds the icon images, loading each from bytes stored in the database or from a file path
 * according to the row's DBStore flag. New icons get ids from a fixed 200–399 range instead of the
 * general database id finder. The parent-id constructor creates the collection's own record when
 * Read finds none.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
	public class IconCollection : AccessBOCollection
	{
		public IconCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			Read();
		}

		// Defines Masked (enabled) Menus for IconCollection.
		public override int MenuMask
		{
			get
			{
				// Download is always on, New while Count is under MaxIndex, and value 8 plus
				// Delete once an icon exists.
				int iMenuMask = (int) AccessBO.MenuValue.Download;
				if(Count < MaxIndex)
					iMenuMask = iMenuMask | (int) AccessBO.MenuValue.New;
				if(Count > 0)
					iMenuMask = iMenuMask | 8 | (int) AccessBO.MenuValue.Delete;
				return iMenuMask;
			}
		}

		// Typed accessor
		public new Icon this[int index]
		{
			get{return (Icon)List[index];}
			set { List[index] = value; }
		}

		public IconCollection(int Parent_ID,object Parent):
			base(Parent_ID,Parent,"Icons")
		{
			// The sentinel timestamp shows whether Read found a stored record; if Read leaves it
			// unchanged, Create runs.
			Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
			Read(); // Parent data read from DataBase
			if(Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
				Create(); // No data found insert parent data into database
		}

		/// <summary>Creates a new Icon and adds it to the collection.</summary>
		/// <returns>The new Icon object created.</returns>
		public override object AddChild()
		{
			Icon newI = null;

			try
			{
				int id = -1;

				// -1 means the icon range is full, so null is returned; exception handling matches
				// the other collections.
				id = FindNextIconID("Icon", "Icon_ID");
				if(id != -1)
				{
					newI = new Icon(id, this);
					Add(newI);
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
			return newI;
		}

		// Icon IDs are allocated from the range 200 - 399.
		private static int FindNextIconID(string sTable, string sColumn)
		{
			// Scans upward from 200 for the first value missing from the used keys. Example: with
			// keys 200, 201 and 203 it returns 202.
			int dbIndex = 200;
			int count = 0;
			int inputId = -1;								
			int max = 400;

			DataSet keys = GetUsedKeys(sTable, sColumn);

			// With 400 or more used keys the scan is skipped and -1 is returned.
			if (keys.Tables[0].Rows.Count < max)
			{
				dbIndex = 200;
				for(;dbIndex < max;dbIndex++)
				{
					for(count = 0; count < keys.Tables[0].Rows.Count;count++)
					{
						if(Convert.ToInt16(keys.Tables[0].Rows[count]["Key_ID"]) == dbIndex)
							break;
					}
					if(count == keys.Tables[0].Rows.Count)
					{
						inputId = dbIndex;
						break;
					}
				}
				// Running off the end of the loop means 200–399 are all taken.
				if(dbIndex == max)
					inputId = -1;
			}
			return inputId;
		}

		// Loads Icons from SQL Server
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			SqlCommand command = new SqlCommand("ID_IconRead", connection);
			command.CommandType = System.Data.CommandType.StoredProcedure;

			System.Data.SqlClient.SqlParameter parameterId = new System.Data.SqlClient.SqlParameter("@Icon_ID", System.Data.SqlDbType.SmallInt);
			Data.SqlClient.SqlParamHelper.SetInt(parameterId,-1);
			command.Parameters.Add(parameterId);

			using (SqlDataReader dataReader = command.ExecuteReader())
			{
				while (dataReader.Read())
				{
					System.Drawing.Image image;

					// DBStore rows take the image from the IconImage bytes, or null when that
					// column is DBNull; other rows load FullPath when the file exists, else null.
					if (Convert.ToBoolean(dataReader["DBStore"]))
					{
						if (dataReader["IconImage"] != DBNull.Value)
						{
							byte[] data = (byte[])(dataReader["IconImage"]);
							MemoryStream stream = new MemoryStream(data);
							image = System.Drawing.Image.FromStream(stream);
						}
						else
							image = null;
					}
					else
					{
						if(File.Exists(dataReader["FullPath"].ToString()))
							image = System.Drawing.Image.FromFile(dataReader["FullPath"].ToString());
						else
							image = null;
					}

					// The icon keeps the file name, path, loaded image (possibly null) and storage
					// flag.
					Icon newIcon = new Icon(Data.SqlClient.SqlParamHelper.GetInt(dataReader["Icon_ID"]),
						dataReader["FileName"].ToString(), dataReader["FullPath"].ToString(), image,
						Convert.ToBoolean(dataReader["DBStore"]), this);

					Add(newIcon);
				}
			}
		}
	}
}
