/*
 * Keeps one input point of an SIO, under an SCP, in step with the ID_InputCreate, ID_InputRead,
 * ID_InputUpdate and ID_InputDelete stored procedures. The values kept are the input, SIO and SCP
 * ids, the Mercury index, ICVT, debounce and hold time. The fields start at ICVT 0x02, debounce 4
 * and hold time 0. The parent-collection constructor replaces these with values from the hardware
 * template for the SIO's type, and Create sets ICVT to 0 for SGS boards before the insert. Read,
 * Update and Create map the fields one to one onto the procedure parameters. isEditMode follows
 * the same pattern as the other AccessBO types: Create clears it, and GetPropertiesDialog uses it
 * once.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Windows.Forms;

using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
	public class Input : AccessBO
	{
		#region private
		private int m_Input_ID = -1;
		private int m_SIO_ID = -1;
		private int m_SCP_ID = -1;
		/// <summary>
		/// The ICVT value used unless a hardware template or the SGS rule in Create replaces it.
		/// </summary>
		private int m_ICVT_ID = 0x02;
		/// <summary>
		/// Debounce and hold time keep these start values unless a template input point supplies
		/// others.
		/// </summary>
		private int m_Debounce = 4;
		private int m_Hold_Time = 0;
		private bool isEditMode = true;
		#endregion

		#region Constructors

		/// <summary>
		/// Takes the ids from the tree. The SIO is the node's grandparent and the SCP is four
		/// levels up, so the link node must sit at that depth. This runs outside any try block, so
		/// a missing ancestor throws straight to the caller.
		/// </summary>
		public Input(LinkNode linkNode)
			:base(linkNode)
		{
			m_Input_ID = linkNode.Id;
			m_SIO_ID = linkNode.Parent.Parent.Id;
			m_SCP_ID = linkNode.Parent.Parent.Parent.Parent.Id;
			Read();
		}

		/// <summary>
		/// The parent must be an InputCollection, which supplies the SIO and SCP ids. No try block
		/// guards this constructor, so failures in the SIO or template reads reach the caller.
		/// </summary>
		public Input(int DB_ID, int MercuryIndex, object Parent)
			:base(DB_ID, Parent)
		{
			//assign the ID
			m_Input_ID = DB_ID;
			m_SIO_ID = ((InputCollection)Parent).SIO_ID;
			m_SCP_ID = ((InputCollection)Parent).SCP_ID;
            //CC456: Populate Input Default Validation 
            base.NameSpaceID = 17;

			// The SIO is read first, because its SioTypeFlag selects which hardware template
			// applies.
			TelmeVan.Premisys.SIO sio = TelmeVan.Premisys.SIO.Read((Int16)this.SIO_ID);

			// The lookup uses NameSpaceID 17 together with the SIO type. A null result, or one
			// with no Node_ID, leaves the field defaults in place.
			TelmeVan.Premisys.ID_HardwareTemplateReadResult hardwareReadResult = TelmeVan.Premisys.HardwareTemplate.Read(NameSpaceID, (Int32)sio.SioTypeFlag);
            //Check to see if record exist
            if (hardwareReadResult !=null)
            {
                if (hardwareReadResult.Node_ID.HasValue)
                {
                    TelmeVan.Premisys.InputPoint inputPoints = TelmeVan.Premisys.InputPoint.Read(hardwareReadResult.Node_ID.Value);

                    // For the three signal-generator SIO types, the template's ICVT is ignored and
                    // the default 0x02 stays. Debounce and hold time still come from the template.
                    if (sio.SioTypeFlag != TelmeVan.Premisys.SioTypeFlagValue.Type_SignalGen32
                        && sio.SioTypeFlag != TelmeVan.Premisys.SioTypeFlagValue.Type_SignalGen16
                        && sio.SioTypeFlag != TelmeVan.Premisys.SioTypeFlagValue.Type_SignalGen8)
                    {
                        m_ICVT_ID = inputPoints.ICVT_ID.Value;
                    }
                    // Calls .Value on nullable fields, so a template point with no value here
                    // throws InvalidOperationException.
                    m_Debounce = inputPoints.Debounce.Value;
                    m_Hold_Time = inputPoints.Hold_Time.Value;
                }
            }
			// MercuryIndex and the template values are set before ReadCreateIfAbsent, so they are
			// in place when that call runs.
			base.MercuryIndex = MercuryIndex;
			ReadCreateIfAbsent();
		}

		/// <summary>
		/// Every value comes from the caller. Only base.Read runs, and no input procedure is
		/// called.
		/// </summary>
		public Input(int DB_ID, int SIO_ID, int SCP_ID, int MercuryIndex, int ICVT_ID, int Debounce, int Hold_Time, object Parent)
			:base(DB_ID, Parent)
		{
			m_Input_ID = DB_ID;
			base.MercuryIndex = MercuryIndex;
			m_SIO_ID = SIO_ID;
			m_SCP_ID = SCP_ID;
			m_ICVT_ID = ICVT_ID;
			m_Debounce = Debounce;
			m_Hold_Time = Hold_Time;
			base.Read();
		}
		#endregion

		#region public properties
		public int SCP_ID
		{
			get
			{
				return m_SCP_ID;
			}
			set
			{
				m_SCP_ID = value;
			}
		}
		public int SIO_ID
		{
			get
			{
				return m_SIO_ID;
			}
			set
			{
				m_SIO_ID = value;
			}
		}
		public int Input_ID
		{
			get
			{
				return m_Input_ID;
			}
			set
			{
				m_Input_ID = value;
			}
		}
		public int ICVT_ID
		{
			get
			{
				return m_ICVT_ID;
			}
			set
			{
				m_ICVT_ID = value;
			}
		}
		public int Debounce
		{
			get
			{
				return m_Debounce;
			}
			set
			{
				m_Debounce = value;
			}
		}
		public int HoldTime
		{
			get
			{
				return m_Hold_Time;
			}
			set
			{
				m_Hold_Time = value;
			}
		}
		#endregion

		#region public UI Overrides
		public override int MenuMask
		{
			get
			{
				return 10;
			}
		}
		#endregion

		#region AccessBO Members

		[System.ComponentModel.Localizable(false)]
		public override void Create()
		{
			try
			{
				//Determine whether to pass to Populate Images
				isEditMode = false;
				String childNameValue = ((AccessBO)((AccessBOCollection)this.Parent).Parent).Name;

				SIO sio = (SIO)((InputCollection)this.Parent).Parent;
                // The board type drives both the ICVT override below and GenerateName, so it is
                // worked out once before the insert.
                BoardType boardType = AccessBO.DetermineBoardType((SIOType)sio.SIOType_ID);
				/* 434355 Eng48 ACS SIO type issue: SIOType Regular & SGS show Alarm input with Board Supervision Alarm option when device is created for first time 
				 * Handle the inital ICVT_ID - We are setting this attribute based on the board type. We don't want to allow
                 * Board Supervision on Regular Sio's.  If we leave it as platform  "02" then all Type 128 regular Sio's will default to "Board Supervision Alarm" option.*/
                if (boardType == BoardType.SGS)
                    m_ICVT_ID = 0x00;

				//Build the Hardware object.
				using (SqlConnection dbConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					SqlCommand dbCmd = new SqlCommand("ID_InputCreate", dbConn); 
					dbCmd.CommandType = CommandType.StoredProcedure;

					SqlParameter param;

					//Input ID
					param = new SqlParameter("@Input_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Input_ID);
					dbCmd.Parameters.Add(param);

					//SIO ID
					param = new SqlParameter("@SIO_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_SIO_ID);
					dbCmd.Parameters.Add(param);

					//SCP ID
					param = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_SCP_ID);
					dbCmd.Parameters.Add(param);

					//Hardware address index
					param = new SqlParameter ("@Mercury_Input_Index", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, MercuryIndex);
					dbCmd.Parameters.Add(param);

					//ICVT
					param = new SqlParameter ("@ICVT_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_ICVT_ID);
					dbCmd.Parameters.Add(param);

					//Debounce
					param = new SqlParameter ("@Debounce", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Debounce);
					dbCmd.Parameters.Add(param);

					//HoldTime
					param = new SqlParameter ("@Hold_Time", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Hold_Time);
					dbCmd.Parameters.Add(param);
					dbConn.Open();
					dbCmd.ExecuteNonQuery();
				}
				
				//Build the object name from the user configurable fields
                Name = GenerateName(childNameValue, sio.GenDoors, boardType);

				this.Description = Constant.Description + Name;

				//Base properties
				base.Create();
				//Build the Link Node object.
				AssociateLinkNode(
									((AccessBOCollection)this.Parent).Link,
									TreeType.Hardware,
									false
								);
			}
			catch (CreateDataException dataException)
			{
				// A typed exception is rethrown only when the handler says so. Otherwise Create
				// returns as if it had finished.
				if (AppContext.One.ExHandler.Handle(dataException))
				{
					throw;
				}
			}
			catch (Exception unknownException)
			{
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
					//Establish the SqlCommand object based on the Stored Procedure
					SqlCommand dbCmd = new SqlCommand ("ID_InputRead", dbConn);
					dbCmd.CommandType = CommandType.StoredProcedure;
					SqlParameter param;

					//Input ID
					param = new SqlParameter ("@Input_ID", SqlDbType.SmallInt);					
					// The row is looked up by both input id and SIO id, so an input id alone does
					// not find it.
					SqlParamHelper.SetInt(param, m_Input_ID);
					dbCmd.Parameters.Add( param ); 

					//SIO ID
					param = new SqlParameter ("@SIO_ID", SqlDbType.SmallInt);					
					SqlParamHelper.SetInt(param, m_SIO_ID);
					dbCmd.Parameters.Add( param ); 

					dbConn.Open();

					//Execute and retrieve return value
					using(SqlDataReader dr = dbCmd.ExecuteReader())
					{
						//Provides a method to read from the sql server
						if (dr.Read())
						{
							//Set the input object
							m_Input_ID = SqlParamHelper.GetInt(dr["Input_ID"]);
							m_SIO_ID = SqlParamHelper.GetInt(dr["SIO_ID"]);
							m_SCP_ID = SqlParamHelper.GetInt(dr["SCP_ID"]);
							//Pull in mercury index
							MercuryIndex = SqlParamHelper.GetInt(dr["Mercury_Input_Index"]);
							m_ICVT_ID = SqlParamHelper.GetInt(dr["ICVT_ID"]);
							m_Debounce = SqlParamHelper.GetInt(dr["Debounce"]);
							m_Hold_Time = SqlParamHelper.GetInt(dr["Hold_Time"]);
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
		
		/// <summary>
		/// Sends all seven stored values. The base record is updated only after the procedure has
		/// succeeded.
		/// </summary>
		public override void Update()
		{
			try
			{
				using (SqlConnection dbConn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ))
				{
					//Establish the SqlCommand object based on the Stored Procedure
					SqlCommand dbCmd = new SqlCommand ("ID_InputUpdate", dbConn);
					dbCmd.CommandType = CommandType.StoredProcedure;

					SqlParameter param;

					//Input ID
					param = new SqlParameter ("@Input_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Input_ID);
					dbCmd.Parameters.Add(param);

					//SIO ID
					param = new SqlParameter("@SIO_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_SIO_ID);
					dbCmd.Parameters.Add(param);

					//SCP ID
					param = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_SCP_ID);
					dbCmd.Parameters.Add(param);

					//Hardware address index
					param = new SqlParameter ("@Mercury_Input_Index", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, MercuryIndex);
					dbCmd.Parameters.Add(param);

					//ICVT
					param = new SqlParameter ("@ICVT_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_ICVT_ID);
					dbCmd.Parameters.Add(param);

					//Debounce
					param = new SqlParameter ("@Debounce", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Debounce);
					dbCmd.Parameters.Add(param);

					//Hold_Time
					param = new SqlParameter ("@Hold_Time", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Hold_Time);
					dbCmd.Parameters.Add(param);
					
					dbConn.Open();
					dbCmd.ExecuteNonQuery();
				}
				
				//Base Properties
				base.Update();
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
		/// Only Input_ID is passed here, while Read also needs SIO_ID to find the row.
		/// </summary>
		public override void Delete()
		{
			try
			{
				using (SqlConnection dbConn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ))
				{
					//Establish the SqlCommand object based on the Stored Procedure
					SqlCommand dbCmd = new SqlCommand ("ID_InputDelete", dbConn);
					dbCmd.CommandType = CommandType.StoredProcedure;

					SqlParameter param;

					//deletes the main record
					param = new SqlParameter ("@Input_ID", SqlDbType.SmallInt);
					SqlParamHelper.SetInt(param, m_Input_ID);
					dbCmd.Parameters.Add(param);

					dbConn.Open();
					dbCmd.ExecuteNonQuery();
				}
				
				//Base Properties
				base.Delete();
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

		//return properties dialog
		public override PropertiesBase GetPropertiesDialog()
		{
			// Hands the current mode to InputProperties, then resets it to true, so only the
			// dialog opened right after Create gets false.
			InputProperties propDialog = new InputProperties(this, isEditMode);
			isEditMode = true;
			return propDialog;
		}

		#endregion
	}
}
