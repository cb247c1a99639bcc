/*
 * Reads and maintains reader and floor access items on behalf of one operator. Lookups call static
 * helpers, resolve a passport given by ID or by name into the other, and fill blank names on what
 * they return. Every write goes through the GMS_Gate singleton, tagged with the source of action
 * fixed at construction. AddNewGAG(ref GAG) and AddNewGRG first query the database for a
 * case-insensitive name clash, and the operator privileges are checked only before deleting a GAG
 * or GRG.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Solrovia.GMS_API.APIClient.AccessControl;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.Database;
using Solrovia.GMS_API.Database.CardAccess;
using Solrovia.GMS_API.Web2GMS;


namespace Solrovia.GMS_API.APIClient.AccessControl
{
	public class ReadersFloorsAccessLevelItems
	{
		#region Private Data Members
		/// <summary>
		/// Passed unchanged to every GMS_Gate write call made by this class.
		/// </summary>
		private SourceOfAction m_sourceOfAction;
		/// <summary>
		/// Consulted only by DeleteGAG and DeleteGRG.
		/// </summary>
		private GMSOperatorPrivileges m_operatorPrivs;
		#endregion Private Data Members

		#region Constructor
		/// <summary>
		/// Internal, so instances are created only inside this assembly.
		/// </summary>
		internal ReadersFloorsAccessLevelItems(GMSOperatorPrivileges operatorPrivs,
														SourceOfAction sourceOfAction)
		{
			m_operatorPrivs = operatorPrivs;
			m_sourceOfAction = sourceOfAction;
		}//~ReadersFloorsAccessLevelItems(GMSOperatorPrivileges operatorPrivs)
		#endregion Constructor

		#region Get READERS GROUPS
		/// <summary>
		/// Passport must be reference type (its names are assigned inside foreach), so resolving
		/// the ID from the name here updates the caller's passport too. Returns null when no GAG
		/// exists for the ID, unlike GetGRG, which throws.
		/// </summary>
		public ReaderAccess.GAG GetGAG(Passport gagPassport)
		{
			#region ParameterValidation
			if (gagPassport.ID == 0 && gagPassport.Name == "") throw new ApplicationException("Invalid operation");
			#endregion ParameterValidation

			if (gagPassport.ID == 0 && gagPassport.Name != "")
				gagPassport.ID = GlobalAccessGroup.GetGAGIdByName(gagPassport.Name);

			ReaderAccess.GAG gag = GlobalAccessGroup.GetGAG(gagPassport.ID);
			if (gag == null) return null;

			if (gag.Name == "")
				gag.Name = GlobalAccessGroup.GetGAGNameById(gagPassport.ID);

			// Reader group passports with a blank name are filled one by one; a failed lookup
			// leaves that name blank rather than failing the call.
			foreach (Passport grgPsp in gag.GrgPassports)
				if (grgPsp.Name == "")
				{
					string name = "";
					bool bOK = GlobalReaderGroup.GetGRGNameById(grgPsp.ID, ref name);
					if (bOK) grgPsp.Name = name;
				}

			return gag;
		}//~GetGAG

		/// <summary>
		/// Resolves the ID from the name when only the name is given; a missing GRG raises
		/// ApplicationException instead of returning null.
		/// </summary>
		public ReaderAccess.GRG GetGRG(Passport grgPassport)
		{
			if (grgPassport.ID == 0 && grgPassport.Name == "") throw new ApplicationException("Invalid operation");

			if (grgPassport.ID == 0 && grgPassport.Name != "")
				grgPassport.ID = GlobalReaderGroup.GetGRGIdByName(grgPassport.Name);

			ReaderAccess.GRG grg = GlobalReaderGroup.GetGRG(grgPassport.ID);

			if (grg != null)
			{
				if (grg.Name == "")
				{
					string name = "";
					bool bOK = GlobalReaderGroup.GetGRGNameById(grgPassport.ID, ref name);
					if (bOK) grg.Name = name;
				}
				return grg;
			}
			else
				throw new ApplicationException("failed reading GRG from dB");
		}//~GetGRG
		#endregion Get READERS GROUPS

		#region Add / Modify / Delete READERS GROUPS

		/// <summary>
		/// Passes straight to the gate with no name checks.
		/// </summary>
		public eGagOperationResult AddNewGAG(ref ReaderAccess.GAG_With_StandAloneReaders aGAG)
		{
			return GMS_Gate.GetInstance().AddNewGAG(ref aGAG, m_sourceOfAction);
		}

		public eGagOperationResult AddNewGAG(ref ReaderAccess.GAG aGAG)
		{
			// Names must be 1 to 63 characters; 64 or more is rejected before any database access.
			if ((aGAG.Name == "") || (aGAG.Name.Length >= 64)) return eGagOperationResult.NEGATIVE;

			// !! check if Name exists
			string strSelect =
							 String.Format("select TOP 1 name from GLOBALACCESSGROUP where UPPER(name)='{0}'",
																						   aGAG.Name.ToUpper().Replace("'", "''"));
			System.Data.SqlClient.SqlDataReader rdrGag;

			bool bNameExists;

			try
			{
				rdrGag = SqlDataAccess.ExecuteReader(System.Data.CommandType.Text, strSelect);
				bNameExists = false;
				if (rdrGag.HasRows)
				{
					bNameExists = true;
				}
				rdrGag.Close();

				if (bNameExists)
					return eGagOperationResult.NEGATIVE;
			}
			catch (Exception)
			{
				return eGagOperationResult.NEGATIVE;
			}

			// ID is cleared so the gate assigns a new one; after the call it is copied back from
			// the wrapper, e.g. gate gives 42, so aGAG.ID becomes 42.
			aGAG.ID = 0;
			ReaderAccess.GAG_With_StandAloneReaders nGAG =
										new ReaderAccess.GAG_With_StandAloneReaders(aGAG);

			eGagOperationResult eRet =
							 GMS_Gate.GetInstance().AddNewGAG(ref nGAG, m_sourceOfAction);

			aGAG.ID = nGAG.ID;

			return eRet;
		}//~eGagOperationResult AddNewGAG(GAG aGAG)

		/// <summary>
		/// Rejects unsaved groups (ID 0) and groups with no reader groups before calling the gate.
		/// </summary>
		public eGagOperationResult ModifyGAG(ReaderAccess.GAG aGAG, ref int duplicateGag)
		{
			if (aGAG.ID == 0) return eGagOperationResult.NEGATIVE;
			if ((aGAG.GrgPassports == null) || (aGAG.GrgPassports.Count == 0))
				return eGagOperationResult.NEGATIVE;

			eGagOperationResult eRet =
						GMS_Gate.GetInstance().ModifyGAG(
									new ReaderAccess.GAG_With_StandAloneReaders(aGAG), m_sourceOfAction, ref duplicateGag);

			// The gate reports, through duplicateGag, the ID owning the name. If it differs from
			// aGAG.ID, e.g. 5 against 9, the result becomes DUPLICATELE_NAME and the caller keeps
			// 9; if it matches, the gate result stands and duplicateGag is reset to -1.
			if (aGAG.ID != duplicateGag)
			{
				eRet = eGagOperationResult.DUPLICATELE_NAME;
			}
			else
			{
				duplicateGag = -1;
			}

			return eRet;
		}//~eGagOperationResult ModifyGAG(GAG aGAG)

		/// <summary>
		/// Same name rules as AddNewGAG, but the GRG is handed to the gate directly and its ID
		/// comes back through the ref parameter.
		/// </summary>
		public eGrgOperationResult AddNewGRG(ref ReaderAccess.GRG aGRG)
		{
			if ((aGRG.Name == "") || (aGRG.Name.Length >= 64)) return eGrgOperationResult.NEGATIVE;

			// !! check if Name exists
			string strSelect =
							 String.Format("select TOP 1 name from GLOBALREADERGROUP where UPPER(name)='{0}'",
																						   aGRG.Name.ToUpper().Replace("'", "''"));

			try
			{
				System.Data.SqlClient.SqlDataReader rdrGrg =
					 SqlDataAccess.ExecuteReader(System.Data.CommandType.Text, strSelect);
				bool bNameExists = false;
				if (rdrGrg.HasRows)
				{
					bNameExists = true;
				}
				rdrGrg.Close();

				if (bNameExists)
					return eGrgOperationResult.NEGATIVE;
			}
			catch (Exception eex)
			{
				// Unlike AddNewGAG, the failure message is traced before returning NEGATIVE.
				System.Diagnostics.Trace.WriteLine(eex.Message);
				return eGrgOperationResult.NEGATIVE;
			}

			aGRG.ID = 0;

			eGrgOperationResult eRet =
				GMS_Gate.GetInstance().AddNewGRG(ref aGRG, m_sourceOfAction);

			return eRet;
		}//~ eGrgOperationResult AddNewGRG(ref GRG aGRG)

		/// <summary>
		/// Requires a saved GRG with at least one reader access entry; duplicateGrg is interpreted
		/// as in ModifyGAG.
		/// </summary>
		public eGrgOperationResult ModifyGRG(ref ReaderAccess.GRG aGRG, ref int duplicateGrg)
		{
			if (aGRG.ID == 0) return eGrgOperationResult.NEGATIVE;
			if ((aGRG.ReaderAccess == null) || (aGRG.ReaderAccess.Count == 0))
				return eGrgOperationResult.NEGATIVE;

			eGrgOperationResult eRet =
				GMS_Gate.GetInstance().ModifyGRG(ref aGRG, m_sourceOfAction, ref duplicateGrg);

			if (aGRG.ID != duplicateGrg)
			{
				eRet = eGrgOperationResult.DUPLICATELE_NAME;
			}
			else
			{
				duplicateGrg = -1;
			}

			return eRet;
		}//~eGrgOperationResult ModifyGRG(GRG aGRG)

		public
		bool DeleteGAG(Passport aGAG)
		{
			// Throws rather than returning false, so callers can tell a privilege refusal from a
			// failed delete.
			if (!m_operatorPrivs.CanDeleteReaderAccessItems()) {
				throw new OperatorPrivilegesException();
			}

			return GMS_Gate.GetInstance().DeleteGAG(aGAG, m_sourceOfAction);
		}

		public bool DeleteGRG(Passport aGRG)
		{
			if (!m_operatorPrivs.CanDeleteReaderAccessItems()) {
				throw new OperatorPrivilegesException();
			}

			return GMS_Gate.GetInstance().DeleteGRG(aGRG, m_sourceOfAction);
		}

		#endregion Add / Modify / Delete READERS GROUPS

		#region Get FLOORS GROUPS
		/// <summary>
		/// Returns null when the name matches no ID or the ID has no name; otherwise builds a new
		/// FAG from the resolved pair and loads its floor access passports.
		/// </summary>
		public FloorAccess.FAG GetFAG(Passport fagPassport)
		{
			#region ParameterValidation
			if (fagPassport.ID == 0 && fagPassport.Name == "") throw new ApplicationException("Invalid operation");
			#endregion ParameterValidation

			if (fagPassport.ID == 0 && fagPassport.Name != "")
			{
				fagPassport.ID = FloorAccessGroup.GetFagIdByName(fagPassport.Name);
				if (fagPassport.ID == 0) return null;
			}

			if (fagPassport.ID != 0 && fagPassport.Name == "")
			{
				fagPassport.Name = FloorAccessGroup.GetFagNameById(fagPassport.ID);
				if (fagPassport.Name == string.Empty) return null;
			}

			FloorAccess.FAG fag = new FloorAccess.FAG(fagPassport.ID, fagPassport.Name);

			fag.FloorAccess = FloorAccessGroup.GetFalPassportsByFagID(fagPassport.ID);

			foreach (FloorAccess.SiteEntityPassport falPsp in fag.FloorAccess)
			{
				if (falPsp.Name == "")
				{
					// Floor access names are looked up per site, since the lookup takes both
					// SiteID and ID.
					falPsp.Name = FloorAccessGroup.GetFalNameById(falPsp.SiteID, falPsp.ID);
				}
			}

			return fag;
		}//~GetFAG

		/// <summary>
		/// A name-only passport is matched case-insensitively against the levels of its site; the
		/// first match wins, and no match returns null.
		/// </summary>
		public FloorAccess.FAL GetFAL(FloorAccess.SiteEntityPassport falPassport)
		{
			#region ParameterValidation
			if (falPassport.ID == 0 && falPassport.Name == "")
				throw new ApplicationException("Invalid operation");
			#endregion ParameterValidation

			if (falPassport.ID == 0 && falPassport.Name != "")
			{
				foreach (FloorAccess.FAL level in FloorAccessGroup.GetListOfFalPassportsBySiteID(falPassport.SiteID))
					if (string.Equals(level.Name, falPassport.Name, StringComparison.OrdinalIgnoreCase)) { falPassport.ID = level.ID; break; }
				if (falPassport.ID == 0) return null;
			}

			if (falPassport.ID != 0 && falPassport.Name == "")
			{
				falPassport.Name = FloorAccessGroup.GetFalNameById(falPassport.SiteID, falPassport.ID);
				if (falPassport.Name == string.Empty) return null;
			}


			FloorAccess.FAL fal = new FloorAccess.FAL(falPassport.SiteID, falPassport.ID, falPassport.Name);

			fal.FloorGrpsTZs.AddRange(FloorAccessGroup.GetFloorAccessByFalId(falPassport.SiteID, falPassport.ID));

			// A level with no floor group and time zone entries is reported as null, the same as a
			// missing level.
			if ((fal.FloorGrpsTZs == null) || (fal.FloorGrpsTZs.Count == 0)) return null;

			return fal;
		}

		/// <summary>
		/// The passport is used as given, with no ID or name resolution; a group with no floors
		/// returns null.
		/// </summary>
		public FloorAccess.FloorGroup GetFloorGroup(FloorAccess.SiteEntityPassport floorGroupPsp)
		{
			FloorAccess.FloorGroup fg = new FloorAccess.FloorGroup(floorGroupPsp.SiteID, floorGroupPsp.ID, floorGroupPsp.Name);
			ArrayList floors = FloorAccessGroup.GetFloorsFromFloorGroupId((int)floorGroupPsp.SiteID, floorGroupPsp.ID);

			if (floors.Count == 0) return null;

			fg.Floors = floors;

			return fg;
		}

		#endregion Get FLOORS GROUPS

		#region Add / Modify / Delete FLOORS GROUPS
		/// <summary>
		/// Both floor group writes pass straight to the gate without checks here.
		/// </summary>
		public eFagOperationResult AddNewFAG(ref FloorAccess.FAG aFAG)
		{
			return GMS_Gate.GetInstance().AddNewFAG(ref aFAG, m_sourceOfAction);
		}

		public eFagOperationResult DeleteFAG(Passport fagPsp)
		{
			return GMS_Gate.GetInstance().DeleteFAG(fagPsp, m_sourceOfAction);
		}
		#endregion Add / Modify / Delete FLOORS GROUPS

		/// <summary>
		/// Thin pass-throughs to SiteGroups with no extra handling.
		/// </summary>
		public SiteGroup GetSiteGroup(string name)
		{
			return SiteGroups.GetSiteGroup(name);
		}

		public Dictionary<short, string> GetListOfSiteGroups()
		{
			return SiteGroups.GetListOfSiteGroups();
		}
	}
}
