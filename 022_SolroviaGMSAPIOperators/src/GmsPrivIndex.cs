/*
 * Names the nibble positions in the operator's packed privilege array. Each value is a nibble
 * index passed to the ArrayOfNibbles indexer or to GetPrivilege, so position n sits in byte n/2,
 * in the low half when n is even. For example, PL_CFGCARDACS at 21 reads the high nibble of byte
 * 10.
 */
using Solrovia.GMS_API.Web2GMS;
using Solrovia.GMS_API.HostIO;
using Solrovia.GMS_API.Utils;
using Solrovia.GMS_API.Database.SystemFiles;
using Solrovia.GMS_API.Partitioning;
using Solrovia.GMS_API.CardAccess;
using Solrovia.GMS_API.Counters;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.Common;
using Solrovia.GMS_API.ServerEnvironment;

namespace Solrovia.GMS_API.Operators
{
	// CA in front of the variables within the enum stand for "card access" 
	internal enum GmsPrivIndex : byte
	{
		/// <summary>
		/// Positions 0 through 64 are numbered without gaps.
		/// </summary>
		PL_VOICECODE 		= 0,
		PL_GROUPCMDS 		= 1,
		PL_ALMACTION 		= 2,
		PL_SITEMAP 			= 3,
		PL_SITEDATA 		= 4,
		PL_SITECONTACT 		= 5,
		PL_ALMSUSPEND 		= 6,
		PL_REALLOCATE 		= 7,
		PL_ALMNOACTION 		= 8,
		PL_POINTDATA 		= 9,
		PL_POINTACTION 		= 10,
		PL_CUSTOMIZE 		= 11,
		PL_SYSFILES 		= 12,
		PL_CFGOPERATOR 		= 13,
		PL_CFGMSGPRIO 		= 14,
		PL_CFGPRIODATA 		= 15,
		PL_CFGSUMLAYOUT 	= 16,
		PL_CFGSUMCOLOR 		= 17,
		PL_CFGUSERTEXT 		= 18,
		PL_CFGPCPTIMES 		= 19,
		PL_CFGPSPTIMES 		= 20,
		PL_CFGCARDACS 		= 21,
		PL_READERCMDS 		= 22,
		PL_MONITORING 		= 23,
		PL_SYSSUM 			= 24,
		PL_LOGVIEW 			= 25,
		PL_FILEBKUP 		= 26,
		PL_FILEDELETE 		= 27,
		PL_FILERESTORE 		= 28,
		PL_CFGDISSCHEME 	= 29,
		PL_RUNRANDOMDEMO 	= 30,
		PL_RUNFIXEDDEMO 	= 31,
		PL_NETSTS 			= 32,
		PL_LOGONINFO 		= 33,
		PL_WSEVENTS 		= 34,
		PL_HOLIDAYS 		= 35,
		PL_CREATEDBASE 		= 36,
		PL_SITEGROUPS 		= 37,
		PL_CFGSYSPARMS 		= 38,
		PL_ACK 				= 39,
		PL_CACUSTOMIZE 		= 40,
		PL_IMPORTDB 		= 41,
		PL_SHUTDOWN 		= 42,
		PL_TASKSWITCH 		= 43,
		PL_STSCHANGE 		= 44,
		PL_CFGTASK 			= 45,
		PL_CUSTOMIZEMENU 	= 46,
		PL_POINTGROUPS 		= 47,
		PL_GROUPACTION 		= 48,
		PL_SOAK 			= 49,
		PL_DELLOGFILE 		= 50,
		PL_DELREPFILE 		= 51,
		PL_SYSTIMESET 		= 52,
		PL_CFGSITEREPORT 	= 53,
		PL_CFGNETREPORT 	= 54,
		PL_CFGUSERREPORT 	= 55,
		PL_CFGMSGFILTER 	= 56,
		PL_RESTORELOG 		= 57,
		PL_PRINTLOG 		= 58,
		PL_PRINTREPORT 		= 59,
		PL_GUARDTOUR 		= 60,
		PL_AUTHCODE 		= 61,
		PL_USERPRIV 		= 62,
		PL_GENINSTR 		= 63,
		PL_DLUPARMS 		= 64, 

		/// <summary>
		/// No names are given for 65 to 116, 119 to 121 or 123 to 127.
		/// </summary>
		PL_ISOLATE			= 117,
		PL_ONOFF			= 118,
		PL_USERDEFCMDS		= 122,
		
		/// <summary>
		/// Card access entries, marked CA, begin at 128. PL_CARDSTATUS at 176 is the highest name
		/// and sits in the low nibble of byte 88, so reading it needs at least 89 bytes of
		/// privilege data.
		/// </summary>
		PL_CATXNMANAGER		= 128,
		PL_CAPERSONAL		= 129,
		PL_CACARDDETAIL		= 130,
		PL_CAEXPIRYDATE		= 131,
		PL_CAPRINTBADGE		= 132,
		PL_CABADGELAYOUT	= 133,
		PL_CAACCESSLEVELS	= 134,
		PL_CATIMEZONES		= 135,
		PL_CAREADERGROUPS	= 136,
		PL_CACARDDBPRINT	= 137,
		PL_CAENCODELAYOUT	= 138,
		PL_CAUSERFIELDS		= 139,
		PL_CAREPORTS		= 140,
		PL_CADOWNLOADPARM	= 141,
		PL_CACAPTUREPHOTO	= 142,
		PL_CACAPTURESIGN	= 143,
		PL_CASEARCH			= 144,
		PL_CADELETECARD		= 145,
		PL_CAADDCARD		= 146,
		PL_CADEFOPTIONS		= 147,
		PL_CAENCODEBADGE	= 148,
		PL_CLEARALLEVENTS	= 149,
		PL_USERPINCODES		= 150,
		PL_VBADD			= 151,
		PL_VBDELETE			= 152,
		PL_VBEDIT			= 153,
		PL_VBPRINT			= 154,
		PL_CABULKUPDATE		= 155,
		PL_CANNEDRESP		= 156,
		PL_MVPOINTSELECT	= 157,
		PL_CAEXECFLAG		= 158,
		PL_CUSTOMIZEKB		= 159,
		PL_MESSAGEBOARD		= 160,
		PL_ADDRBOOK			= 161,
		PL_CAMSELECT		= 162,
		PL_CARDBROADCAST	= 163,
		PL_POINTSTATS		= 164,
		PL_EVENTTYPESEL		= 165,
		PL_SAVE2TEMPLATE	= 166,
		PL_TEXT2SPEECH		= 167,
		PL_CFGLOGFILTER		= 168,
		PL_EDITMSGFILES		= 169,
		PL_EDITINFOPRIO		= 170,
		PL_DAYMODECMD		= 171,
		PL_DIAGNOSTIC_HW	= 172,
		PL_VBMANAGER		= 173,
		PL_CAALTEMPLATES	= 174,
		PL_CAUSERFLAGS		= 175,
		PL_CARDSTATUS		= 176,
	}
}
