/*
 * Stores one icon record through the ID_IconCreate, ID_IconRead, ID_IconUpdate and ID_IconDelete
 * stored procedures. The image lives in one of two places, chosen by DBStore: as JPEG bytes in the
 * IconImage column, or as a file on the fileshare whose type is Icons. Create inserts a row with
 * no image or thumbnail, and only a later Update writes the image, its 100x100 thumbnail and the
 * DBStore flag. PropertiesDialog keeps the caller's ImageList, so that Update and Delete can
 * replace the list entry at index Icon_ID. Create clears isEditMode; the next GetPropertiesDialog
 * passes that value to the dialog and then sets it back to true.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;


using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.BusinessObject.Fileshare;
using Fileshare = TelmeVan.Premisys.Fileshare;
using TelmeVan.Types;
using TelmeVan.Utilities;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
	public class Icon : AccessBO
	{
		#region Private Variables

		/// <summary>
		/// True means the image bytes are kept in the IconImage column. False means the image is a
		/// file named FileName in the icons fileshare, and the column is sent as null.
		/// </summary>
		private bool m_DBStore = false;
		private Image m_IconImage;
		/// <summary>
		/// Stays -1 until a constructor copies in the database or link-node id. It is the key for
		/// every stored procedure and the index into the master ImageList.
		/// </summary>
		private int m_Icon_ID = -1;
		private string m_FileName = String.Empty;
		private string m_FullPath = String.Empty;
		/// <summary>
		/// Only Create sets this to false, so only the dialog opened right after a Create gets
		/// false. GetPropertiesDialog sets it back to true after each use.
		/// </summary>
		private bool isEditMode = true;
        //#95792 Icon list does not update thumbnail in list view immediately
        private ImageList m_MasterList = null;

		#endregion

		#region Constructor

		/// <summary>
		/// Takes the id from the tree node and loads the whole row at once through Read.
		/// </summary>
		public Icon(LinkNode linkNode)
			:base(linkNode)
		{
			m_Icon_ID = linkNode.Id;
			Read();
		}

		/// <summary>
		/// Loads by id through ReadCreateIfAbsent instead of Read.
		/// </summary>
		public Icon(int DB_ID, object Parent)
			:base(DB_ID, Parent)
		{
			m_Icon_ID = DB_ID;
			this.ReadCreateIfAbsent();
		}

		/// <summary>
		/// Every field comes from the caller, so only base.Read runs and the icon procedure is
		/// never queried.
		/// </summary>
		public Icon(int DB_ID, string FileName, string FullPath, Image IconImage, bool DBStore, object Parent)
			:base(DB_ID, Parent)
		{
			m_Icon_ID = DB_ID;
			m_FileName = FileName;
			m_FullPath = FullPath;
			m_IconImage = IconImage;
			m_DBStore = DBStore;
			base.Read();
		}

		#endregion

		#region Public Properties

		public int Icon_ID
		{
			get
			{
				return m_Icon_ID;
			}
		}

		public Image IconImage
		{
			get
			{
				return m_IconImage;
			}
			set
			{
				m_IconImage = value;				
			}
		}

		public string FileName
		{
			get
			{
				return m_FileName;
			}
			set
			{
				m_FileName = value;				
			}
		}

		public string FullPath
		{
			get
			{
				return m_FullPath;
			}
			set
			{
				m_FullPath = value;				
			}
		}

		public bool DBStore
		{
			get
			{
				return m_DBStore;
			}
			set
			{
				m_DBStore = value;
			}
		}

		#endregion
		#region UI Overrides

		public override int ControlMenuMask
		{
			get
			{
				return 1;
			}
		}

		#endregion


        #region AccessBO Members

        /// <summary>
        /// Runs in this order: insert the row, set Name and Description, call base.Create, then
        /// link the new node under the parent collection's link in the Icons tree.
        /// </summary>
        public override void Create()
		{
			try
			{
				//Determine whether to pass to Populate Images
				isEditMode = false;
				string childNameValue;

				using (SqlConnection dbConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					SqlCommand dbCmd = new SqlCommand("ID_IconCreate", dbConn);
					dbCmd.CommandType = CommandType.StoredProcedure;

					SqlParameter param;
					
					//Icon ID
					param = new SqlParameter ("@Icon_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Icon_ID);
					dbCmd.Parameters.Add( param );

					//File Name
					param = new SqlParameter ("@FileName", SqlDbType.NVarChar, 255);
					SqlParamHelper.SetString(param, m_FileName);
					dbCmd.Parameters.Add( param );

					//File Path
					param = new SqlParameter ("@FullPath", SqlDbType.NVarChar, 255);
					SqlParamHelper.SetString(param, m_FullPath);
					dbCmd.Parameters.Add( param );

					//Icon 
					param = new SqlParameter ("@IconImage", SqlDbType.Image);
					// The image and thumbnail are inserted as nulls. The real bytes are written
					// only by Update.
					param.IsNullable = true;
					param.Value = DBNull.Value;
					dbCmd.Parameters.Add(param);

					//Thumb
					param = new SqlParameter ("@Thumbnail", SqlDbType.Image);
					param.IsNullable = true;
					param.Value = DBNull.Value;
					dbCmd.Parameters.Add(param);
					
					dbConn.Open();
					dbCmd.ExecuteNonQuery();
				}
				
				// The parent must be an AccessBOCollection. If it is not, the cast throws, and the
				// general catch below wraps the error as a CreateDataException.
				childNameValue = ((AccessBOCollection)this.Parent).ChildName;

				//Set Icon Properties
				this.Name = childNameValue + "(ID: " + m_Icon_ID.ToString() + ")";
				this.Description = Constant.Description + childNameValue;

				//Base properties
				base.Create();
				

				//Build the Link Node object.
				AssociateLinkNode(
								((AccessBOCollection)this.Parent).Link,
								TreeType.Icons,
								false
								);

			}
			catch (CreateDataException dataException)
			{
				// A typed exception is rethrown only when the handler returns true. Otherwise it
				// is swallowed and the call returns normally.
				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw;
				}
			}
			catch (Exception unknownException)
			{
				// Any other exception is traced and then wrapped, so the handler always receives a
				// CreateDataException.
				unknownException.WriteToTrace();

				CreateDataException dataException = 
					new CreateDataException(unknownException, Constant.ExceptionFailAccessBoCreate, this.GetType().Name);

				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw dataException;
				}
			}
		}

		public override void Read()
		{
			try
			{
				using (SqlConnection dbConn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ))
				{

					SqlCommand dbCmd = new SqlCommand ("ID_IconRead", dbConn);
					dbCmd.CommandType = CommandType.StoredProcedure;
					SqlParameter param;

					param = new SqlParameter ("@Icon_ID", SqlDbType.SmallInt);					
					SqlParamHelper.SetInt(param, m_Icon_ID);
					dbCmd.Parameters.Add( param );
					dbConn.Open();

					using(SqlDataReader dr = dbCmd.ExecuteReader())
					{
						// When no row matches, every field keeps its current value and base.Read
						// is skipped.
						if (dr.Read())
						{						
							m_DBStore = Convert.ToBoolean(dr["DBStore"]);
							m_FileName = dr["FileName"].ToString();
							m_FullPath = dr["FullPath"].ToString();
							if (m_DBStore)
							{
								if (dr["IconImage"] != System.DBNull.Value)
								{
									// In database mode, the stored bytes are decoded straight into
									// an Image. A null column leaves IconImage null, and null
									// stands for the default icon.
									byte[] buffer = (byte[])dr["IconImage"];
									MemoryStream stream = new MemoryStream(buffer);
									IconImage = System.Drawing.Image.FromStream(stream);
								}
								else
								{
									IconImage = null;
								}
							}
							else
							{
								//Determine fileshare
								Fileshare fileshare = null;
								// Takes the first share whose type is Icons. If there is none,
								// fileshare stays null, the Path.Combine below throws, and the
								// error ends as a ReadDataException.
								Fileshare[] fileShares = FileshareBO.GetFileshares();
								foreach (Fileshare fs in fileShares)
								{
									if (fs.Type == FileshareTypeEnum.Icons)
									{
										//Get Fileshare
										fileshare = fs;
										break;
									}
								}
								
								string imagePath = Path.Combine(fileshare.Directory, this.FileName);
								FileInfo fileInfo = new FileInfo(imagePath);
								//Doesn't exist - Icon was not copied over :(
								if (!fileInfo.Exists)
								{
									//Use default icon
									IconImage = null;
								}
								else
								{
									// The file's pixels are copied onto a new Bitmap and the
									// loaded image is disposed. This way IconImage does not keep
									// holding the file that Image.FromFile opened.
									Image currentImage = System.Drawing.Image.FromFile(imagePath);
									IconImage = new System.Drawing.Bitmap(currentImage.Width, currentImage.Height);
									Graphics g = Graphics.FromImage(IconImage);
									g.DrawImage(currentImage, 0, 0);
									currentImage.Dispose();
								}
							}
							//Base Properties
							base.Read();
						}
					}
				}
			}
			catch (ReadDataException dataException)
			{
				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw;
				}
			}
			catch (Exception unknownException)
			{
				unknownException.WriteToTrace();

				ReadDataException dataException = 
					new ReadDataException(unknownException, Constant.ExceptionFailAccessBoRead, this.GetType().Name);

				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw dataException;
				}
			}

		}

		public override void Update()
		{
			try
			{
				using (SqlConnection dbConn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ))
				{
					
					SqlCommand dbCmd = new SqlCommand ("ID_IconUpdate", dbConn);
					dbCmd.CommandType = CommandType.StoredProcedure;

					SqlParameter param;
					
					//Icon ID
					param = new SqlParameter ("@Icon_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Icon_ID);
					dbCmd.Parameters.Add(param);

					//File Name
					param = new SqlParameter ("@FileName", SqlDbType.NVarChar, 255);
					SqlParamHelper.SetString(param, m_FileName);
					dbCmd.Parameters.Add( param );

					//File Path
					param = new SqlParameter ("@FullPath", SqlDbType.NVarChar, 255);
					SqlParamHelper.SetString(param, m_FullPath);
					dbCmd.Parameters.Add( param );

					//Icon
					param = new SqlParameter ("@IconImage", SqlDbType.Image, int.MaxValue);
					param.IsNullable = true;
					if (m_DBStore)
					{
						if (m_IconImage != null)
						{
							MemoryStream stream = new MemoryStream();
							m_IconImage.Save(stream, ImageFormat.Jpeg);
							stream.Seek(0, SeekOrigin.Begin);
							byte[] bitmapData = stream.GetBuffer();
							param.Value = bitmapData;
						}
						else
						{
							param.Value = DBNull.Value;
						}
					}
					else
					{
						// In file mode, the column is sent as null and the image is saved to the
						// icons share under FileName, before the stored procedure runs.
						param.Value = DBNull.Value;
						Fileshare fileshare = null;
						Fileshare[] fileShares = FileshareBO.GetFileshares();
						foreach (Fileshare fs in fileShares)
						{
							if (fs.Type == FileshareTypeEnum.Icons)
							{
								//Get Fileshare
								fileshare = fs;
								break;
							}
						}

						// When the share directory is missing the update fails before the row is
						// changed, so the stored image is kept.
						if (Directory.Exists(fileshare.Directory))
						{
							string path = Path.Combine(fileshare.Directory, this.FileName);
							this.IconImage.Save(path);
						}
						else
						{
							throw new DirectoryNotFoundException(fileshare.Directory);
						}
					}
					dbCmd.Parameters.Add(param);
					//Thumbnail
					param = new SqlParameter ("@Thumbnail", SqlDbType.Image);
					param.IsNullable = true;
					// A thumbnail is built from the current image in both storage modes.
					// BestFitImage gets a 100x100 target size and a white background.
					if (m_IconImage != null)
					{
						BestFitImage maker = new BestFitImage();
						param.Value = maker.BestFitToBuffer(new Bitmap(m_IconImage), new Size(100, 100), Color.White);
					}
					else
					{
						param.Value = DBNull.Value;
					}
					dbCmd.Parameters.Add(param);

					// DBStore is sent only here. A freshly created row gets its storage mode on
					// the first Update.
					param = new SqlParameter ("@DBStore", SqlDbType.Bit);
					param.Value = m_DBStore;
					dbCmd.Parameters.Add(param);

					dbConn.Open();
					dbCmd.ExecuteNonQuery();
				}


				//Base Properties
				base.Update();
                //#95792 Icon list does not update thumbnail in list view immediately
                if (m_MasterList != null && m_IconImage != null)
                {
                    m_MasterList.Images[m_Icon_ID] = m_IconImage;
                } //#100205 & 100354 (issues with large icon)
                else if (m_MasterList != null)
                {
                    m_MasterList.Images[m_Icon_ID] = (System.Drawing.Image)Access.Common.Constant.DefaultIcon;
                }
            }
			catch (UpdateDataException dataException)
			{
				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw;
				}
			}
			catch (Exception unknownException)
			{
				unknownException.WriteToTrace();

				UpdateDataException dataException = 
					new UpdateDataException(unknownException, Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);

				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw dataException;
				}
			}

		}

		/// <summary>
		/// Removes the row by id, then calls base.Delete. If a master list is known, its entry at
		/// Icon_ID is set back to the default icon.
		/// </summary>
		public override void Delete()
		{
			try
			{
				using (SqlConnection dbConn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ))
				{
					
					SqlCommand dbCmd = new SqlCommand ("ID_IconDelete", dbConn);
					dbCmd.CommandType = CommandType.StoredProcedure;

					SqlParameter param;
					param = new SqlParameter ("@Icon_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Icon_ID);
					dbCmd.Parameters.Add(param);
					dbConn.Open();
					dbCmd.ExecuteNonQuery();
				}

				//Base Properties
				base.Delete();

                //#95792 Icon list does not update thumbnail in list view immediately
                if (m_MasterList != null)
                    m_MasterList.Images[m_Icon_ID] = (System.Drawing.Image)Access.Common.Constant.DefaultIcon;
            
		    }
			catch (DeleteDataException dataException)
			{
				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw;
				}
			}
			catch (Exception unknownException)
			{
				unknownException.WriteToTrace();

				DeleteDataException dataException = 
					new DeleteDataException(unknownException, Constant.ExceptionFailAccessBoDelete, this.GetType().Name);

				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw dataException;
				}
			}
		}

		public override DialogResult PropertiesDialog(ImageList masterList, bool newAddition)
		{
			// Stays Cancel if an exception is swallowed by the handler, so callers see Cancel in
			// that case.
			DialogResult result = DialogResult.Cancel;
			try
			{
				PropertiesBase propertyDialog = GetPropertiesDialog();
				propertyDialog.MasterImageList = masterList;

				// Kept on the instance so that the Update below, or a later Delete, can refresh
				// this icon's thumbnail in the list.
				m_MasterList = masterList;

				result = propertyDialog.ShowDialog();
				// OK saves every edited property through Update. A plain Cancel changes nothing.
				if (result == DialogResult.OK)
				{
					//Call object's update method
					this.Update();
				}
				else if (result == DialogResult.Cancel)
				{
					// When the dialog recorded a data exception on a new addition, the row that
					// Create inserted is backed out. It is removed from the parent collection
					// first, then deleted. After that the dialog's exception is thrown into the
					// catches below.
					if (propertyDialog.DataExceptionOccurred)
					{
						if (newAddition)
						{
							//Back out the temporary add.
							if (this._parent != null)
							{
								AccessBOCollection accessBOCollection = (AccessBOCollection)this._parent;
								accessBOCollection.RemoveChild(this);
							}
							this.Delete();
						}
						throw propertyDialog.DataException;
					}
				}
			}
			catch (IDDataException dataException)
			{
				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw;
				}
			}
			catch (Exception unknownException)
			{
				unknownException.WriteToTrace();

				//Uknown exception
				AccessUIException dataException = 
					new AccessUIException("Error occurred on Properties dialog for " + 
					this.GetType().ToString(), unknownException);

				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw dataException;
				}
			}
			return result;
		}

		//return properties dialog
		public override PropertiesBase GetPropertiesDialog()
		{
			// Passes the current mode to the dialog, then resets it. Only the first dialog after a
			// Create gets false.
			IconProperties propDialog = new IconProperties(this, isEditMode);
			isEditMode = true;
			return propDialog;
		}

		#endregion
	}
}
