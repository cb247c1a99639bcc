/*
 * Turns the operator's privilege nibbles into yes/no answers for card access and related features.
 * Each nibble is a bit set of view, edit, execute and a fourth mode, and OperatorPrivilege tests
 * those bits. OperatorPrivilege_CardAccess picks named nibbles by GmsPrivIndex into one
 * OperatorPrivilege per feature. GMSOperatorPrivileges builds the nibble array from the operator
 * record and combines the per-feature bits into permission checks. Many checks that change card
 * data also require edit on the card access manager privilege.
 */
using System;

namespace Solrovia.GMS_API.Operators
{
	/// <summary>
	/// Bit values within one privilege nibble; a nibble may combine them, so 5 means view plus
	/// execute.
	/// </summary>
	public class GmsPrivAccessMode
	{
		public const int VIEW_MODE	= 1 ;
		public const int EDIT_MODE	= 2 ;
		public const int EXEC_MODE	= 4 ;
		public const int DP_MODE	= 8 ;
	}

	/// <summary>
	/// Holds one privilege nibble and answers per-mode bit tests; the parameterless form has no
	/// bits set, so every check is false. No method here tests DP_MODE.
	/// </summary>
	[Serializable] public class OperatorPrivilege
	{
		private byte m_value;

		public OperatorPrivilege( byte v )
		{
			m_value = v ;
		}
		public OperatorPrivilege()
		{
			m_value = 0 ;
		}
		public bool CanView()
		{
			return ( (m_value & GmsPrivAccessMode.VIEW_MODE) != 0) ;
		}
		public bool CanExec()
		{
			return ( (m_value & GmsPrivAccessMode.EXEC_MODE) != 0) ;
		}
		public bool CanEdit()
		{
			return ( (m_value & GmsPrivAccessMode.EDIT_MODE) != 0) ;
		}
	}

	/// <summary>
	/// Holds one OperatorPrivilege per feature, filled from fixed nibble positions. As a struct it
	/// is copied on assignment, though the copies share the OperatorPrivilege objects.
	/// </summary>
	[Serializable] public struct OperatorPrivilege_CardAccess
	{
		public OperatorPrivilege m_addCard ;
		public OperatorPrivilege m_bulkUpdate ;
		public OperatorPrivilege m_capturePhoto ;
		public OperatorPrivilege m_captureSignature ;
		public OperatorPrivilege m_cardAccessManager ;
		public OperatorPrivilege m_cardDownloadAllSites ;
		public OperatorPrivilege m_cardTransManager ;
		public OperatorPrivilege m_cardTypeTemplate ;
		public OperatorPrivilege m_CardStatus	;
		public OperatorPrivilege m_AccessLevelTemplates; 
		public OperatorPrivilege m_CardReports;
		public OperatorPrivilege m_customizeCardAccess;
		public OperatorPrivilege m_deleteCard;
		public OperatorPrivilege m_downloadCardAccessDatabase ;
		public OperatorPrivilege m_AccessLevel ;
		public OperatorPrivilege m_BadgeLayout ;
		public OperatorPrivilege m_CardDetails ;
		public OperatorPrivilege m_userPinPriv ;
		public OperatorPrivilege m_UserDefinedFields ;
		public OperatorPrivilege m_EncodeLayout ;
		public OperatorPrivilege m_ExpiryDate ;
		public OperatorPrivilege m_AccessLevelItems ;
		public OperatorPrivilege m_PersonalDetails ;
		public OperatorPrivilege m_Timezones ;
		public OperatorPrivilege m_encodeBadge ;
		public OperatorPrivilege m_executiveOperationSelection ;
		public OperatorPrivilege m_UserFlags	;
		public OperatorPrivilege m_printBadge;
		public OperatorPrivilege m_printDatabase;
		public OperatorPrivilege m_searchCardDatabase;
		public OperatorPrivilege m_siteContacts	;
		public OperatorPrivilege m_cardReaderCommands;

		public OperatorPrivilege m_siteMap;
		public OperatorPrivilege m_pointSoak;
		public OperatorPrivilege m_pointIsolate;
		public OperatorPrivilege m_pointOnOff;
		public OperatorPrivilege m_summaryManager;
		public OperatorPrivilege m_groupCommands;
		public OperatorPrivilege m_eventManager;
		public OperatorPrivilege m_staffVerificationCode;
		public OperatorPrivilege m_userDefinedCommands;
		public OperatorPrivilege m_deleteCardholder;


		/// <summary>
		/// Every index must be below the nibble count of the array passed in, or the indexer throws
		/// ApplicationException. The highest index used here is PL_CARDSTATUS at 176.
		/// </summary>
		internal OperatorPrivilege_CardAccess( ArrayOfNibbles arrayOfNipples )
		{
			m_addCard 					= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAADDCARD ] ); 
			m_bulkUpdate 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CABULKUPDATE ] ); 
			m_capturePhoto 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CACAPTUREPHOTO ] ); 
			m_captureSignature 			= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CACAPTURESIGN ] ); 
			m_cardAccessManager 		= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CFGCARDACS ] ); 
			// 0xff sets every mode bit, so this privilege grants view, edit and execute regardless
			// of the operator record; the same holds for m_cardReaderCommands and
			// m_deleteCardholder.
			m_cardDownloadAllSites 		= new OperatorPrivilege( (byte) 0xff ); 
			m_cardTransManager 			= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CATXNMANAGER ] ); 
			m_cardTypeTemplate 			= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CADEFOPTIONS ] ); 
			m_CardStatus				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CARDSTATUS ] ); 
 			m_AccessLevelTemplates		= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAALTEMPLATES ] ); 
			m_CardReports				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAREPORTS ] ); 
			// Reads the same nibble as m_AccessLevel below, so the two always agree.
			m_customizeCardAccess 		= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAACCESSLEVELS ] ); 
			m_deleteCard 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CADELETECARD  ] ); 
			m_downloadCardAccessDatabase = new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CADOWNLOADPARM  ] ); 
			m_AccessLevel 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAACCESSLEVELS ] ); 
			m_BadgeLayout 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CABADGELAYOUT ] ); 
			m_CardDetails 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CACARDDETAIL ] ); 
			m_userPinPriv 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_USERPINCODES ] ); 
			m_UserDefinedFields 		= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAUSERFIELDS ] ); 
			// Reads the same nibble as m_BadgeLayout, so the two always agree.
			m_EncodeLayout 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CABADGELAYOUT ] ); 
			m_ExpiryDate 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAEXPIRYDATE ] ); 
			m_AccessLevelItems 			= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAREADERGROUPS ] ); 
			m_PersonalDetails 			= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAPERSONAL ] ); 
			m_Timezones 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CATIMEZONES ] ); 
			// Reads the same nibble as m_addCard.
			m_encodeBadge 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAADDCARD ] ); 
			m_executiveOperationSelection = new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAEXECFLAG ] ); 
			m_UserFlags 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAUSERFLAGS ] ); 
			m_printBadge 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CAPRINTBADGE ] ); 
			m_printDatabase 			= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CACARDDBPRINT ] ); 
			m_searchCardDatabase 		= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_CASEARCH ] ); 
			m_siteContacts 				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_SITECONTACT ] ); 

			m_cardReaderCommands		= new OperatorPrivilege( (byte) 0xff );

			m_siteMap					= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_SITEMAP ] ); 
			m_pointSoak					= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_SOAK ] ); 
			m_pointIsolate				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_ISOLATE ] ); 
			m_pointOnOff				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_ONOFF ] ); 
			m_summaryManager			= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_SYSSUM ] ); 
			m_groupCommands				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_GROUPCMDS ] ); 
			m_eventManager				= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_MONITORING ] ); 
			m_staffVerificationCode		= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_VOICECODE ] ); 
			m_userDefinedCommands		= new OperatorPrivilege( (byte)arrayOfNipples[ (byte)GmsPrivIndex.PL_USERDEFCMDS ] ); 
			m_deleteCardholder			= new OperatorPrivilege( (byte) 0xff );
		}
	}

	/// <summary>
	/// Keeps the raw nibble array for index lookups and the per-feature struct for the named
	/// checks; both come from the same data.
	/// </summary>
	[Serializable] public class GMSOperatorPrivileges : ICloneable
	{
		private OperatorPrivilege_CardAccess m_cardAccessPrivs ;
		// also store integer array (arrayOfNipples) out of which access privileges are built
		private ArrayOfNibbles m_arrayOfNipples ;

		/// <summary>
		/// The UserAccess nibbles come first and the UserAccess1 nibbles follow. An index at or
		/// past the first array's nibble count, which is twice its byte length, lands in
		/// UserAccess1.
		/// </summary>
		public GMSOperatorPrivileges( GmsOperatorInfo operatorInfo )
		{
			m_arrayOfNipples = new ArrayOfNibbles( operatorInfo.UserAccess ) ;
			m_arrayOfNipples.concat( new ArrayOfNibbles( operatorInfo.UserAccess1 ) ) ;
			m_cardAccessPrivs = new OperatorPrivilege_CardAccess( m_arrayOfNipples ) ;
		}
		/// <summary>
		/// Used only by Clone, which fills both fields itself.
		/// </summary>
		private GMSOperatorPrivileges() {}

		private OperatorPrivilege_CardAccess CardAccessFlags
		{
			get{ return m_cardAccessPrivs; }
		}
		/// <summary>
		/// The byte index allows 0 to 255, but any value at or above the stored nibble count throws
		/// ApplicationException from the indexer.
		/// </summary>
		public byte GetPrivilege( byte index )
		{
			return m_arrayOfNipples[index] ;
		}

		/// <summary>
		/// The clone refers to the same nibble array and, through the copied struct, to the same
		/// OperatorPrivilege objects as the original.
		/// </summary>
		public object Clone()
		{
			// turns out m_arrayOfNipples does not have to be deep cloned
			// because ArrayOfNipples struct is never changed by its
			// users (it means the clone and the original can both refer at it).
			GMSOperatorPrivileges clone = new GMSOperatorPrivileges() ;
			clone.m_cardAccessPrivs = this.m_cardAccessPrivs;
			clone.m_arrayOfNipples = this.m_arrayOfNipples;
			return clone;
		}
		/// <summary>
		/// True if the card access manager nibble has any of view, edit or execute set; a nibble of
		/// 8 alone gives false.
		/// </summary>
		public bool CanLogin()
		{
			// Priv value should either indicate "file access is required" or "page access is required".
			return CardAccessFlags.m_cardAccessManager.CanExec() || CardAccessFlags.m_cardAccessManager.CanEdit() || CardAccessFlags.m_cardAccessManager.CanView() ;
		}
		/// <summary>
		/// Needs edit on the card access manager plus edit or execute on add card. A manager nibble
		/// of 2 with an add-card nibble of 4 gives true, while a manager nibble of 1 gives false
		/// whatever add card holds.
		/// </summary>
		public bool CanCreateCard()
		{
			return CardAccessFlags.m_cardAccessManager.CanEdit() &&
					( CardAccessFlags.m_addCard.CanEdit() || CardAccessFlags.m_addCard.CanExec() ) ;
		}
		public bool CanDeleteCard()
		{
			return CardAccessFlags.m_cardAccessManager.CanEdit() &&
				( CardAccessFlags.m_deleteCard.CanEdit() || CardAccessFlags.m_deleteCard.CanExec() ) ;
		}
		public bool CanSaveCard()
		{
			return CardAccessFlags.m_cardAccessManager.CanEdit() ;
		}
		public bool CanDeleteReaderAccessItems()
		{
			return CardAccessFlags.m_AccessLevelItems.CanEdit() ;
		}
		public bool CanEditAccessLevel()
		{
			return CardAccessFlags.m_cardAccessManager.CanEdit() && CardAccessFlags.m_AccessLevel.CanEdit();;
		}
		/// <summary>
		/// Unlike CanEditAccessLevel, this reads the access level items nibble rather than the
		/// access level one, and it does not require the card access manager.
		/// </summary>
		public bool CanViewAccessLevel()
		{
			return CardAccessFlags.m_AccessLevelItems.CanEdit() || CardAccessFlags.m_AccessLevelItems.CanExec() || CardAccessFlags.m_AccessLevelItems.CanView();
		}
		public bool CanEditCardDetails()
		{
			return CardAccessFlags.m_CardDetails.CanEdit() && CardAccessFlags.m_cardAccessManager.CanEdit(); 
		}
		public bool CanViewCardDetails()
		{
			return CardAccessFlags.m_cardAccessManager.CanView() && CardAccessFlags.m_CardDetails.CanView();
		}
		/// <summary>
		/// Builds on CanEditCardDetails, so it needs edit on card details, on the card access
		/// manager and on the PIN privilege.
		/// </summary>
		public bool CanEditUserPin()
		{
			return CanEditCardDetails() && CardAccessFlags.m_userPinPriv.CanEdit();
		}
		public bool CanViewUserPin()
		{
			return CanViewCardDetails() && CardAccessFlags.m_userPinPriv.CanView();
		}
		/// <summary>
		/// Needs only the execute bit of the card reports nibble. CanGenerateCardReports instead
		/// uses the print database nibble and the manager edit bit.
		/// </summary>
		public bool CanGenerateReports()
		{
			return CardAccessFlags.m_CardReports.CanExec();
		}
		public bool CanEditUserFlags()
		{
			return CardAccessFlags.m_UserFlags.CanEdit();
		}
		/// <summary>
		/// Needs both edit and execute on the same nibble, so 6 or 7 passes while 2 or 4 alone
		/// fails.
		/// </summary>
		public bool CanControlExecutiveOperationFlag()
		{
			return CardAccessFlags.m_executiveOperationSelection.CanEdit() && CardAccessFlags.m_executiveOperationSelection.CanExec();
		}
		/// <summary>
		/// Returns false early without the card access manager edit bit; otherwise it accepts edit
		/// or execute on card status.
		/// </summary>
		public bool CanEditCardStatus()
		{
			if( !CardAccessFlags.m_cardAccessManager.CanEdit() )
				return false;

			return CardAccessFlags.m_CardStatus.CanEdit() || CardAccessFlags.m_CardStatus.CanExec();
		}
		public bool CanSetCardType()
		{
			return CardAccessFlags.m_cardTypeTemplate.CanEdit() && CardAccessFlags.m_cardTypeTemplate.CanExec();
		}
		public bool CanSetExpireDate()
		{
			return CardAccessFlags.m_ExpiryDate.CanEdit() && CardAccessFlags.m_cardAccessManager.CanEdit();
		}
		public bool CanViewCardholderPhoto()
		{
			return CardAccessFlags.m_capturePhoto.CanView() || CardAccessFlags.m_capturePhoto.CanEdit();
		}
		/// <summary>
		/// Checks the manager and print badge edit bits first, and only then the capture photo edit
		/// bit.
		/// </summary>
		public bool CanSetCardholderPhoto()
		{
			if( !(CardAccessFlags.m_cardAccessManager.CanEdit() && CardAccessFlags.m_printBadge.CanEdit()) )
				return false ;
			return CardAccessFlags.m_capturePhoto.CanEdit() ;
		}
		public bool CanEditPersonalDetails()
		{
			return CardAccessFlags.m_PersonalDetails.CanEdit() && CardAccessFlags.m_cardAccessManager.CanEdit() ; 
		}
		public bool CanEditUserDefinedFields()
		{
			return CardAccessFlags.m_UserDefinedFields.CanEdit() && CardAccessFlags.m_cardAccessManager.CanEdit() ; 
		}
		public bool CanGenerateCardReports()
		{
			return CardAccessFlags.m_cardAccessManager.CanEdit() && ( CardAccessFlags.m_printDatabase.CanEdit() || CardAccessFlags.m_printDatabase.CanExec() ) ;
		}
		public bool CanPrintBadge()
		{
			return CardAccessFlags.m_cardAccessManager.CanEdit() && CardAccessFlags.m_printBadge.CanEdit(); 
		}
		/// <summary>
		/// Reads the PL_SITEMAP nibble directly by index, which is the same nibble behind
		/// m_siteMap.
		/// </summary>
		public bool CanExecControllerCommands()
		{
			OperatorPrivilege cmdPriv = new OperatorPrivilege( GetPrivilege((byte)GmsPrivIndex.PL_SITEMAP) );
			return cmdPriv.CanExec();
	}
		public bool CanEditStaff()
		{
			// Needs view or edit on the event manager, which is the monitoring nibble, plus edit
			// on the staff verification code, which is the voice code nibble.
			return ( CardAccessFlags.m_eventManager.CanView() || CardAccessFlags.m_eventManager.CanEdit() ) && CardAccessFlags.m_staffVerificationCode.CanEdit() ; 
		}
		public bool CanEditSiteContacts()
		{
			return CardAccessFlags.m_siteContacts.CanEdit() && CardAccessFlags.m_siteMap.CanEdit();
		}
	}

	/// <summary>
	/// Carries a fixed message; its only constructor takes no message.
	/// </summary>
	public class OperatorPrivilegesException : ApplicationException
	{
		public OperatorPrivilegesException() : base("not enough operator's privileges to carry out a requested operation")
		{
		}
	}
}
