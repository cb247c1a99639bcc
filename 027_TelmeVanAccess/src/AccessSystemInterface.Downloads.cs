/*
 * Builds configuration commands for a panel from rows in the system database and sends them to the
 * panel through a MercuryCmdManager. The private helpers in the card database region and the
 * initialization helpers do not send anything. They append commands through an Action<MercuryCmd>
 * delegate, and the caller sends the whole batch later in the order appended. Most public Download
 * methods create a manager and check IsAttachedAndOnline. They then call a config builder that
 * fills the manager and returns whether it queued anything, and send with a 30000 ms timeout.
 * DownloadTimezones, DownloadAccessLevels and DownloadALVLBlockSpec read the database themselves
 * without the online check. Exceptions are traced and given to AppContext.One.ExHandler, whose
 * result decides between rethrowing and returning the manager as it stands.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;

using System.Data;
using System.Data.SqlClient;

using TelmeVan;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Data.SqlClient;


namespace TelmeVan.Access
{
	public partial class AccessSystemInterface : System.MarshalByRefObject, IAsi
	{
		# region access level spec block //159
		/// <summary>
		/// Only the first row of ID_Command_501 is used. When the procedure returns no rows, the
		/// default-constructed spec is returned with every field left at its default. A negative
		/// MaxElevatorAccessLevels is clamped, so -3 is sent as 0, while ScpNumber and
		/// MaxRelaysPerAcr are copied unchecked.
		/// </summary>
		private MERC_CMD_ELEV_ACCESS_LEVEL_SPEC MERC_CMD_ELEV_ACCESS_LEVEL_SPEC_FromDatabase(int panelId)
		{
			//give elev only code this handles the changing of the eal spec which are panel-based data
			MERC_CMD_ELEV_ACCESS_LEVEL_SPEC sSpec = new MERC_CMD_ELEV_ACCESS_LEVEL_SPEC();

			// The connection is opened before Fill, so Fill leaves it open, and the using block is
			// what closes it on both the normal and the exception path.
			using (SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
			{
				SqlCommand cmd = SqlConfigCmd("ID_Command_501", panelId);
				cmd.Connection = cn;
				cn.Open();

				using (var adapter = new SqlDataAdapter(cmd))
				{
					DataTable dt = new DataTable("Elevator Access Level Spec");
					// Fill returns the number of rows loaded, so zero rows skips all mapping.
					if (adapter.Fill(dt) > 0)
					{
						DataRow row = dt.Rows[0];
						sSpec.ScpNumber = SqlParamHelper.GetShort(row["SCP_ID"]);
						short maxElevatorAccessLevels = SqlParamHelper.GetShort(row["MaxElevatorAccessLevels"]);
						if (maxElevatorAccessLevels < 0)
							maxElevatorAccessLevels = 0;
						sSpec.MaxElevAccessLevels = maxElevatorAccessLevels;
						sSpec.MaxRelaysPerAcr = SqlParamHelper.GetShort(row["MaxRelaysPerAcr"]);
					}
				}
			}
			return sSpec;
		}
		#endregion

		#region card database //1105
		/// <summary>
		/// Reads the card database definition and queues command 1105 only when the database
		/// defines one. When the panel reports an existing card database, that structure is
		/// compared with the database one. A mismatch sets bResetIsRequired, and
		/// choosePanelCommandsOverDatabase decides which of the two structures is queued. The out
		/// flags are cleared first so callers see false when nothing is defined.
		/// </summary>
		private void InitializeCardDatabase(int nPanelId, string sPanelServiceComputer, PanelInformation panelInfo, bool choosePanelCommandsOverDatabase,
			Action<MercuryCmd> addCommandAction, out bool bCardDatabaseDefined, out MERC_CMD_CARDDATABASE cardDbStruct, out bool bResetIsRequired)
		{
			bResetIsRequired = false;
			bCardDatabaseDefined = false;

			try
			{
				cardDbStruct = this.MERC_CMD_CARDDATABASE_FromDatabase(nPanelId, out bCardDatabaseDefined);
				if (bCardDatabaseDefined)
				{
					//verify if there were any card DB changes since the last panel connect
					if (panelInfo.FoundInService && panelInfo.CardDatabaseExists)
					{
						// Any difference reported by the structure's Equals counts as a change,
						// and both versions are traced so the differing values can be compared in
						// the log.
						if (!panelInfo.CardDatabaseStructure.Equals(cardDbStruct))
						{
							bResetIsRequired = true;
							Trace.WriteLine("MERC_CMD_CARDDATABASE FromDatabase = " + cardDbStruct.ToString());
							Trace.WriteLine("MERC_CMD_CARDDATABASE PanelCommands= " + panelInfo.CardDatabaseStructure.ToString());

							// With this flag set, the command carries the panel's own structure,
							// but bResetIsRequired stays true.
							if (choosePanelCommandsOverDatabase)
								cardDbStruct = panelInfo.CardDatabaseStructure;
						}
					}

					var cmd = new MercuryCmd(nPanelId, MercuryCfgCmnd.SCP_CARD_DB_COMMAND_1105, cardDbStruct, sPanelServiceComputer, "SCP Card Database Command(1105)");
					addCommandAction.Invoke(cmd);
				}
			}
			catch (Exception ex)
			{
				// The exception is traced and rethrown with its stack intact, so the caller's
				// handler decides what happens next.
				ex.WriteToTrace();
				throw;
			}
		}
		/// <summary>
		/// Maps the first row of ID_Command_1105 field by field into the card database structure.
		/// bCardDatabaseDefined becomes true only when at least one row came back. With no rows, it
		/// stays false and the structure stays default-constructed.
		/// </summary>
		private MERC_CMD_CARDDATABASE MERC_CMD_CARDDATABASE_FromDatabase(int nPanelId, out bool bCardDatabaseDefined)
		{
			MERC_CMD_CARDDATABASE sCardDbase = new MERC_CMD_CARDDATABASE();
			bCardDatabaseDefined = false;

			using (SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
			{
				SqlCommand cmd = SqlConfigCmd("ID_Command_1105", nPanelId);
				cmd.Connection = cn;
				cn.Open();

				using (var adapter = new SqlDataAdapter(cmd))
				{
					DataTable dt = new DataTable("Card Database");
					if (adapter.Fill(dt) > 0)
					{
						DataRow row = dt.Rows[0];
						sCardDbase.SCP_Number = SqlParamHelper.GetShort(row["SCP_ID"]);
						sCardDbase.NumberOfCards = SqlParamHelper.GetInt(row["NumberOfCards"]);
						sCardDbase.AccessLevelsPerCard = SqlParamHelper.GetShort(row["AccessLevelsPerCard"]);
						sCardDbase.PinDigits = SqlParamHelper.GetShort(row["PinDigits"]);
						sCardDbase.StoreIssueCode = SqlParamHelper.GetShort(row["StoreIssueCode"]);
						sCardDbase.StoreAntipassbackLocation = SqlParamHelper.GetShort(row["StoreAntipassbackLoc"]);
						sCardDbase.StoreActivationDate = SqlParamHelper.GetShort(row["StoreActivationDate"]);
						sCardDbase.StoreExpirationDate = SqlParamHelper.GetShort(row["StoreExpirationDate"]);
						sCardDbase.StoreVacationDate = SqlParamHelper.GetShort(row["StoreVacationDate"]);
						sCardDbase.StoreUpgradeDate = SqlParamHelper.GetShort(row["StoreUpgradeDate"]);
						sCardDbase.NumberOfUserLevels = SqlParamHelper.GetShort(row["NumberOfUserLevels"]);
						sCardDbase.StoreUseLimit = SqlParamHelper.GetShort(row["StoreUseLimit"]);
						sCardDbase.SupportTimedAntipassback = SqlParamHelper.GetShort(row["SupportTimedAntipassback"]);
						sCardDbase.PrecisionAccessTimezones = SqlParamHelper.GetShort(row["PrecisionAccessTimezones"]);
						sCardDbase.HostResponseTimeout = SqlParamHelper.GetShort(row["HostResponseTimeout"]);
						sCardDbase.StoreAssetGroups = SqlParamHelper.GetShort(row["StoreAssetGroups"]);
                        sCardDbase.MxmUserType = SqlParamHelper.GetShort(row["MxmUserType"]);

                        // One length drives both the free-form block size and the first free-form
                        // field. A value of 40 gives nFreeformBlockSize 40, fieldType 1 and
                        // fieldSize 40. A value of 0 or less gives fieldType 0, with the size
                        // still copied as read.
                        short encodedTotalCardBitLen = SqlParamHelper.GetShort(row["EncodedCardLength"]);
						sCardDbase.nFreeformBlockSize = encodedTotalCardBitLen;
						sCardDbase.fldsFreeform1.fieldType = encodedTotalCardBitLen > 0 ? (short)1 : (short)0; //assuming rdr defn will cover/handle any class/xFF values
						sCardDbase.fldsFreeform1.fieldSize = encodedTotalCardBitLen;

						sCardDbase.bAccExceptionList = SqlParamHelper.GetShort(row["AccessExceptionList"]);
						bCardDatabaseDefined = true;
					}
				}
			}
			return sCardDbase;
		}
		#endregion
	
		/// <summary>
		/// Compares the card count the panel currently holds, from Premisys.SCP.CardDbSize, with
		/// NumberOfCards in the given structure. A current size of 5000 against 10000 in the
		/// structure sets bResetIsRequired. A current size of 0 never does. Unlike
		/// InitializeCardDatabase, this method queues command 1105 every time, even when the sizes
		/// match.
		/// </summary>
		private void PerformIDReportCheck(int nPanelID, string sPanelServiceComputer, PanelInformation panelInfo, MERC_CMD_CARDDATABASE cardDBStruct, Action<MercuryCmd> addCommandAction, out bool bResetIsRequired)
		{
			bResetIsRequired = false;

			try
			{
				int currentSize = Premisys.SCP.CardDbSize((short)nPanelID);
				if (currentSize != 0 && currentSize != cardDBStruct.NumberOfCards)
				{
					// Reset is required
					bResetIsRequired = true;

					// The log pairs the structure's card count with the panel's SCP device
					// configuration, not its card database structure.
					Trace.WriteLine("MERC_CMD_SCP_SCP FromDatabase = " + cardDBStruct.NumberOfCards.ToString());
					Trace.WriteLine("MERC_CMD_SCP_SCP PanelCommands= " + panelInfo.SCPDeviceConfigurationStructure.ToString());
				}

				var cmd = new MercuryCmd(nPanelID, MercuryCfgCmnd.SCP_CARD_DB_COMMAND_1105, cardDBStruct, sPanelServiceComputer, "SCP Card Database Command(1105)");
				addCommandAction.Invoke(cmd);
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}


		/// <summary>
		/// Queues three steps in a fixed order: demand polling mode 214 with mode 2, whatever
		/// MSP1Config appends, then set panel time 302. The time structure has only SCP_Number set,
		/// and all other fields keep their defaults.
		/// </summary>
		private void AppendRemainingInitializationCommands(int nPanelID, string sPanelServiceComputer, Action<MercuryCmd> addCommandAction)
		{
			try
			{
				//set default demand polling mode
				MERC_CMD_POLLMODE pollMode = new MERC_CMD_POLLMODE();
				pollMode.SCP_Number = (short)nPanelID;  // SCP number.
				pollMode.DemandPollingMode = 2;
				var cmd = new MercuryCmd(nPanelID, MercuryCfgCmnd.SCP_DEMAND_POLLING_MODE_214, pollMode, sPanelServiceComputer, "Demand Polling Mode(214)");
				addCommandAction.Invoke(cmd);

				// MSP1Config receives the same delegate, so its commands land between the polling
				// mode and the time command.
				MSP1Config(nPanelID, addCommandAction);
			
			    // Set Panel Time
				MERC_CMD_TIME setTime = new MERC_CMD_TIME();
				setTime.SCP_Number = (short)nPanelID;						// SCP number
				cmd = new MercuryCmd(nPanelID, MercuryCfgCmnd.SCP_TIME_COMMAND_302, setTime, sPanelServiceComputer, "Set Panel Time(302)");
				addCommandAction.Invoke(cmd);
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}

		//grouping related comands for readability
		public MercuryCmdManager DownloadSIO(int Panel)
		{
            // The manager is created inside the try block. If that creation throws and the handler
            // swallows the exception, the method returns null. Otherwise an offline panel gets
            // back an empty, unsent manager.
            MercuryCmdManager sioCommand = null;

			try
			{
				sioCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					// SIOConfig returns false when it queued nothing, so no empty batch is sent.
					if (SIOConfig(Panel, sioCommand))
						sioCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				// When Handle returns true, the exception is rethrown. When it returns false, the
				// manager is returned as it stands, possibly holding unsent or partly sent
				// commands.
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return sioCommand;
		}
		/// <summary>
		/// This method follows the same create, check online, build and send pattern as
		/// DownloadSIO, with InputConfig as the builder.
		/// </summary>
		public MercuryCmdManager DownloadSIOInputs(int Panel)
		{
			MercuryCmdManager inputsCommand = null;

			try
			{
				inputsCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (InputConfig(Panel, inputsCommand))
						inputsCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return inputsCommand;
		}
		/// <summary>
		/// This method follows the same pattern as DownloadSIO, with OutputConfig as the builder.
		/// </summary>
		public MercuryCmdManager DownloadSIOOutputs(int Panel)
		{
			MercuryCmdManager outputsCommand = null;

			try
			{
				outputsCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (OutputConfig(Panel, outputsCommand))
						outputsCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return outputsCommand;
		}
		/// <summary>
		/// This method follows the same pattern as DownloadSIO, with ReaderConfig as the builder.
		/// </summary>
		public MercuryCmdManager DownloadSIOReaders(int Panel)
		{
			MercuryCmdManager readerCommand = null;

			try
			{
				readerCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (ReaderConfig(Panel, readerCommand))
						readerCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return readerCommand;
		}

		/// <summary>
		/// This method follows the same pattern as DownloadSIO, with WebServicesLoginConfig as the
		/// builder.
		/// </summary>
		public MercuryCmdManager DownloadWebServicesLoginConfig(int Panel)
		{
			MercuryCmdManager webLogincmd = null;

			try
			{
				webLogincmd = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (WebServicesLoginConfig(Panel, webLogincmd))
						webLogincmd.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return webLogincmd;
		}

		public MercuryCmdManager DownloadCardDatabase(int Panel)
		{
			MercuryCmdManager cardDBcommand = null;

			try
			{
				cardDBcommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					// CardDatabaseConfig is called with false for its flag, and the panel is sent
					// the batch only when the builder reports queued commands.
					if (CardDatabaseConfig(Panel, false, cardDBcommand))
						cardDBcommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return cardDBcommand;
		}

		public MercuryCmdManager DownloadDaylightSavingsTime(int Panel)
		{
			MercuryCmdManager daylightSavingsTimeCmd = null;

			try
			{
				daylightSavingsTimeCmd = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					// This builder takes the manager's Add method as a delegate, in the same style
					// as the private helpers above, rather than taking the manager itself.
					if (DaylightSavingsTimeConfig(Panel, daylightSavingsTimeCmd.Add))
						daylightSavingsTimeCmd.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return daylightSavingsTimeCmd;
		}

		public MercuryCmdManager DownloadMonitorPoints(int Panel)
		{
			MercuryCmdManager monitorPointsCommand = null;

            try
			{
				monitorPointsCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					// The monitor point builder fills the manager, and the batch is sent only when
					// the builder returns true.
					if (MonitorPointConfig(Panel, monitorPointsCommand))
						monitorPointsCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return monitorPointsCommand;
		}
		public MercuryCmdManager DownloadControlPoints(int Panel)
		{
			MercuryCmdManager controlPointsCommand = null;

            try
			{
				controlPointsCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (ControlPointConfig(Panel, controlPointsCommand))
						controlPointsCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return controlPointsCommand;
		}
		public MercuryCmdManager DownloadACRPoints(int Panel)
		{
            MercuryCmdManager accessControlReadersCommand = null;

            try
			{
				accessControlReadersCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					// The access control reader builder follows the same fill-then-send rule.
					if (AccessControlReaderConfig(Panel, accessControlReadersCommand))
						accessControlReadersCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return accessControlReadersCommand;
		}
		public MercuryCmdManager DownloadCardFormats(int Panel)
		{
            MercuryCmdManager cardFormatCommand = null;

            try
			{
				cardFormatCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (CardFormatConfig(Panel, cardFormatCommand))
						cardFormatCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return cardFormatCommand;
		}
		public MercuryCmdManager DownloadHolidays(int Panel)
		{
            MercuryCmdManager holidayCommand = null;

            try
			{
				holidayCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (HolidayConfig(Panel, holidayCommand))
						holidayCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return holidayCommand;
		}
		public MercuryCmdManager DownloadTimezones(int Panel, short timeZoneId)
		{
            MercuryCmdManager timezones = null;

            try
			{
				timezones = new MercuryCmdManager();

				var sComputerName = string.Empty;

				using (SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					SqlCommand cmd = SqlConfigCmd("ID_Command_1103", Panel);
					cmd.Connection = cn;
					cn.Open();
					// This parameter is added on top of whatever SqlConfigCmd already put on the
					// command.
					cmd.Parameters.AddWithValue("@TimeZone_ID", (timeZoneId > -1)? (object)timeZoneId : DBNull.Value);

					using (SqlDataReader rdr = cmd.ExecuteReader())
					{
						// Rows are consumed in groups of six, one group per time zone. The outer
						// Read loads interval 0, and the inner loop reads five more rows for
						// intervals 1 to 5. The result set must therefore hold whole groups of six
						// rows.
						if (rdr.HasRows)
						{
							while (rdr.Read())
							{
								MERC_CMD_EXTTIMEZONE sExtTZ = new MERC_CMD_EXTTIMEZONE();
								// The interval buffer is 72 bytes, twelve intervals of six bytes
								// each. Interval 3, for example, is copied to bytes 18 to 23.
								sExtTZ.Intervals = new byte[12 * 6];
								MERC_TZ_INTERVAL[] sIntervalArray = new MERC_TZ_INTERVAL[12];

								sExtTZ.LastModified = 0;

								// The zone header comes from the first row of each group: SCP_ID,
								// the index and the mode.
								sExtTZ.SCP_Number = SqlParamHelper.GetShort(rdr["SCP_ID"]);
								sExtTZ.TimeZoneNumber = SqlParamHelper.GetShort(rdr["Mercury_TimeZone_Index"]);
								sExtTZ.Mode = SqlParamHelper.GetShort(rdr["TimeZoneMode_ID"]);

								// A disabled row yields an all-zero interval instead of being
								// skipped, so the interval slots keep their positions.
								if (Convert.ToBoolean(rdr["Enable"]))
								{
									sIntervalArray[0].Days = SqlParamHelper.GetShort(rdr["DayMask"]);
									sIntervalArray[0].StartTime = SqlParamHelper.GetShort(rdr["StartTime"]);
									sIntervalArray[0].EndTime = SqlParamHelper.GetShort(rdr["EndTime"]);
								}
								else
								{
									sIntervalArray[0].Days = 0;
									sIntervalArray[0].StartTime = 0;
									sIntervalArray[0].EndTime = 0;
								}


								int i = 0;

								for (i = 1; i < 12; i++)
								{
									// Only slots 1 to 5 consume rows. Slots 6 to 11 are
									// zero-filled without reading.
									if (i < 6)
									{
										rdr.Read();

										if (Convert.ToBoolean(rdr["Enable"]))
										{
											sIntervalArray[i].Days = SqlParamHelper.GetShort(rdr["DayMask"]);
											sIntervalArray[i].StartTime = SqlParamHelper.GetShort(rdr["StartTime"]);
											sIntervalArray[i].EndTime = SqlParamHelper.GetShort(rdr["EndTime"]);
										}
										else
										{
											sIntervalArray[i].Days = 0;
											sIntervalArray[i].StartTime = 0;
											sIntervalArray[i].EndTime = 0;
										}
									}
									else
									{
										sIntervalArray[i].Days = 0;
										sIntervalArray[i].StartTime = 0;
										sIntervalArray[i].EndTime = 0;
									}

								}



								// ValidIntervals is fixed at 6 whatever the Enable flags say,
								// because disabled intervals are already zeroed.
								sExtTZ.ValidIntervals = 6;

								// ComputerName is read after the inner loop, so it comes from the
								// sixth row of the group.
								sComputerName = rdr["ComputerName"].ToString().Trim();

								//transfer the data to the byte array
								for (i = 0; i < 12; i++)
								{
									sIntervalArray[i].ToByteArray().CopyTo(sExtTZ.Intervals, i * 6);
								}

								// Now send the command off to the SCP
								timezones.Add(new MercuryCmd(Panel, MercuryCfgCmnd.SCP_EXTENDED_TZ_COMMAND_2103, sExtTZ, sComputerName));

							} //end while reading

							// All zones are queued first and sent in one batch. An empty result
							// set returns an empty manager without sending.
							timezones.SendCommandsGetResults(30000);

						} //end has rows
					} //end using data reader
				} //end using cn
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return timezones;
		}
		public MercuryCmdManager DownloadMPG(int Panel)
		{
            MercuryCmdManager MPGCommand = null;

            try
			{
				MPGCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (MonitorPointGroupConfig(Panel, MPGCommand))
						MPGCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return MPGCommand;
		}

		/// <summary>
		/// The timeout comes from the CardDownloadTimeout setting, with "30000" as the default. If
		/// the setting does not parse, TryParse leaves cardsTimeoutMs at 0, and 0 is what both
		/// CardsConfig and the send receive. The manager is built with the log so it can record the
		/// download.
		/// </summary>
		public MercuryCmdManager DownloadCards(int panel, IDownloadLog log)
		{
			MercuryCmdManager cmd = null;
			try
			{
				cmd = new MercuryCmdManager(log);
				if (IsAttachedAndOnline(panel))
				{
					int cardsTimeoutMs;
					int.TryParse(ConfigValue.ReadValue("CardDownloadTimeout", "30000"), out cardsTimeoutMs);
					if (CardsConfig(panel, cmd, cardsTimeoutMs))
						cmd.SendCommandsGetResults(cardsTimeoutMs);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return cmd;
		}

		/// <summary>
		/// This overload fills a manager the caller owns and sends it even when CardsConfig returns
		/// false. Commands the caller queued earlier therefore go out in the same batch, and the
		/// caller reads results from its own manager.
		/// </summary>
		public void DownloadCards(int panel, MercuryCmdManager cmdManager)
		{
			try
			{
				if (IsAttachedAndOnline(panel))
				{
					int cardsTimeoutMs;
					int.TryParse(ConfigValue.ReadValue("CardDownloadTimeout", "30000"), out cardsTimeoutMs);
					CardsConfig(panel, cmdManager, cardsTimeoutMs);
					cmdManager.SendCommandsGetResults(cardsTimeoutMs);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
		}

		public MercuryCmdManager DownloadAccessAreas(int Panel)
		{
            MercuryCmdManager AreaCmd = null;

            try
			{
				AreaCmd = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					// The access area builder follows the same fill-then-send rule.
					if (AccessAreaConfig(Panel, AreaCmd))
						AreaCmd.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return AreaCmd;
		}

		/// <summary>
		/// The panel's online state is not checked here. ExecuteStoredProcedure hands back a reader
		/// through rdr. Each row becomes one access level command 116, and the batch is sent only
		/// when rows exist.
		/// </summary>
		public MercuryCmdManager DownloadAccessLevels(int Panel)
		{
            MercuryCmdManager accessLevelCommands = null;
			SqlDataReader rdr = null;

			try
			{
				accessLevelCommands = new MercuryCmdManager();

				string sComputerName = string.Empty;

				if (this.ExecuteStoredProcedure("ID_Command_116", Panel, ref rdr))
				{
					if (rdr.HasRows)
					{
						while (rdr.Read())
						{
							MERC_CMD_ACCESS_LEVEL_CONFIGURATION accessLevelCfg = new MERC_CMD_ACCESS_LEVEL_CONFIGURATION();

							accessLevelCfg.LastModified = 0;
							accessLevelCfg.scp_number = SqlParamHelper.GetShort(rdr["SCP_ID"]);
							accessLevelCfg.alvl_number = SqlParamHelper.GetShort(rdr["Mercury_AccessLevel_Index"]);

							byte[] barray = new byte[64 * 2];
							// ACRTZArray must hold 64 two-byte values, which ByteArrayToShortArray
							// unpacks into the 64-entry tz array.
							barray = (byte[])rdr["ACRTZArray"];
							accessLevelCfg.tz = new short[64];
							ByteArrayToShortArray(barray, accessLevelCfg.tz);

							// Each command carries the computer name from its own row.
							sComputerName = rdr["ComputerName"].ToString().Trim();

							// Now send the command off to the SCP
							accessLevelCommands.Add(new MercuryCmd(Panel, MercuryCfgCmnd.SCP_ALVL_COMMAND_116, accessLevelCfg, sComputerName));

						} //end while reading

						accessLevelCommands.SendCommandsGetResults(30000);

					} //end has rows
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			finally
			{
				// The reader is closed here whether the loop finished or threw. If
				// ExecuteStoredProcedure never assigned it, it is still null and this step is
				// skipped.
				if (rdr != null)
					if (!rdr.IsClosed)
						rdr.Close();
			}

			return accessLevelCommands;
		}
		/// <summary>
		/// Each row of ID_Command_124 becomes one block command 124 carrying the activation and
		/// deactivation date parts and the escort code. The reader handling matches
		/// DownloadAccessLevels, including the missing online check.
		/// </summary>
		public MercuryCmdManager DownloadALVLBlockSpec(int Panel)
		{
			MercuryCmdManager ALVLBspecCommands = null;
			SqlDataReader rdr = null;

			try
			{
				ALVLBspecCommands = new MercuryCmdManager();

				string sComputerName = string.Empty;

				if (this.ExecuteStoredProcedure("ID_Command_124", Panel, ref rdr))
				{
					if (rdr.HasRows)
					{
						while (rdr.Read())
						{
							MERC_CMD_ALVL_SPEC_BLOCK_CONFIG ALVLBspec = new MERC_CMD_ALVL_SPEC_BLOCK_CONFIG();

							ALVLBspec.ScpNumber = SqlParamHelper.GetShort(rdr["SCP_ID"]);
							ALVLBspec.Alvlnumber = SqlParamHelper.GetShort(rdr["Mercury_AccessLevel_Index"]);
							ALVLBspec.ActYear = SqlParamHelper.GetShort(rdr["ActivationYear"]);
							ALVLBspec.ActMonth = SqlParamHelper.GetShort(rdr["ActivationMonth"]);
							ALVLBspec.ActDay = SqlParamHelper.GetShort(rdr["ActivationDay"]);
							ALVLBspec.ActHour = SqlParamHelper.GetShort(rdr["ActivationHour"]);
							ALVLBspec.ActMin = SqlParamHelper.GetShort(rdr["ActivationMinute"]);
							ALVLBspec.ActSec = SqlParamHelper.GetShort(rdr["ActivationSecond"]);
							ALVLBspec.DactYear = SqlParamHelper.GetShort(rdr["DeactivationYear"]);
							ALVLBspec.DactMonth = SqlParamHelper.GetShort(rdr["DeactivationMonth"]);
							ALVLBspec.DactDay = SqlParamHelper.GetShort(rdr["DeactivationDay"]);
							ALVLBspec.DactHour = SqlParamHelper.GetShort(rdr["DeactivationHour"]);
							ALVLBspec.DactMin = SqlParamHelper.GetShort(rdr["DeactivationMinute"]);
							ALVLBspec.DactSec = SqlParamHelper.GetShort(rdr["DeactivationSecond"]);
							ALVLBspec.EscortCode = SqlParamHelper.GetShort(rdr["EscortCode_ID"]);

							sComputerName = rdr["ComputerName"].ToString().Trim();

							// Now send the command off to the SCP
							ALVLBspecCommands.Add(new MercuryCmd(Panel, MercuryCfgCmnd.SCP_ALVL_BLOCK_COMMAND_124, ALVLBspec, sComputerName));

						} //end while reading

						// The batch is sent only when at least one row was read.
						ALVLBspecCommands.SendCommandsGetResults(30000);

					} //end has rows
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			finally
			{
				if (rdr != null)
					if (!rdr.IsClosed)
						rdr.Close();
			}

			return ALVLBspecCommands;
		}

		/// <summary>
		/// Only this method and DownloadElevatorAccessLevelConfig trace the exception source and
		/// message through Constant labels instead of WriteToTrace. The rethrow decision is the
		/// same as elsewhere.
		/// </summary>
		public MercuryCmdManager DownloadElevatorAccessLevelSpec(int Panel)
		{
            MercuryCmdManager elevatorAccessLevelSpecCommand = null;

			try
			{
				elevatorAccessLevelSpecCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (ElevatorAccessLevelSpecConfig(Panel, elevatorAccessLevelSpecCommand))
						elevatorAccessLevelSpecCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				Trace.WriteLine(Constant.LabelSource + ex.Source + Constant.LabelDescription + ex.Message);
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return elevatorAccessLevelSpecCommand;
		}

		/// <summary>
		/// ealId is passed through to the builder, which decides which elevator access level
		/// configurations to queue.
		/// </summary>
		public MercuryCmdManager DownloadElevatorAccessLevelConfig(int Panel, short ealId)
		{
			MercuryCmdManager elevatorAccessLevelConfigCommand = null;

			try
			{
				elevatorAccessLevelConfigCommand = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					if (ElevatorAccessLevelConfigConfig(Panel, ealId, elevatorAccessLevelConfigCommand))
						elevatorAccessLevelConfigCommand.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				Trace.WriteLine(Constant.LabelSource + ex.Source + Constant.LabelDescription + ex.Message);
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return elevatorAccessLevelConfigCommand;
		}

		public MercuryCmdManager DownloadProcedures(int Panel)
		{
            MercuryCmdManager procedures = null;

            try
			{
				procedures = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					// The procedure action builder fills the manager, and the batch is sent only
					// when it returns true.
					if (ProcedureActionConfig(Panel, procedures))
						procedures.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return procedures;
		}
		public MercuryCmdManager DownloadTriggers(int Panel)
		{
            MercuryCmdManager triggers = null;

            try
			{
				triggers = new MercuryCmdManager();

				if (IsAttachedAndOnline(Panel))
				{
					// The trigger builder follows the same rule, so an offline panel or an empty
					// configuration returns an unsent manager.
					if (TriggerConfig(Panel, triggers))
						triggers.SendCommandsGetResults(30000);
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return triggers;
		}
	}
}
