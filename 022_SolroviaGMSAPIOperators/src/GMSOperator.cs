/*
 * Wraps one operator's credentials and, after a successful Login, the operator record,
 * partitioning settings, privileges and workstation ID fetched for that login. Login waits for the
 * monitor to report an active server and then logs on through the gate. It uses the returned
 * customize key to load the operator record, whose number drives the partitioning lookup and whose
 * access arrays build the privileges. Until Login succeeds, OperatorPrivileges is null and WS_Id
 * is 0.
 */
using System;
using System.Diagnostics;
using Solrovia.GMS_API.Database.GmsUsers ;
using Solrovia.GMS_API.Partitioning;
using Solrovia.GMS_API.Utils;
using Solrovia.GMS_API.Common ;
using Solrovia.GMS_API.Web2GMS;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.CardAccess;
using Solrovia.GMS_API.Counters;

namespace Solrovia.GMS_API.Operators
{
	public class GMSOperator
	{
		public bool IsLoggedIn
		{
			get { return m_bLoggedIn; }
		}
		GmsOperatorInfo m_operatorInfo		= new GmsOperatorInfo() ; 
		private string m_opLoginName;
		private string m_opPassword ;
		private PartitioningInfo m_opPartInfo ;
		private GMSOperatorPrivileges m_opPrivs ;
		private byte m_wsID = 0 ;
		private bool m_bLoggedIn = false ;

		public byte WS_Id
		{
			get{ return m_wsID; }
		}
		public GMSOperator( string loginName, string password )
		{
			m_opLoginName		= loginName ; 
			m_opPassword		= password ; 
		}
		public tLoginResult Login( byte wstId ) 
		{
			//Depending on the run mode and partitionning (e.g. 64 milestone) it may take some time
			//until the monitor is connected
			Stopwatch timer = new Stopwatch();
			timer.Start();

			String serverIpAddress = null;
			
			// Polls with no pause between reads until a host name appears or 20000 ms elapse; a
			// null after that ends Login without contacting the gate.
			do
			{
				serverIpAddress = GMSMonitor.GetInstance().ActiveServerHostName;
			} while( serverIpAddress == null && timer.ElapsedMilliseconds < 20000 );

			timer.Stop();

			if ( serverIpAddress == null )
			{
				return tLoginResult.LOGIN_RESULT_GMS_SERVER_NOT_AVAILABLE;
			}
			else
			{
				Int32 customizeKey;
				tLoginResult loginResult=
					GMS_Gate.GetInstance().LogOnOperator( m_opLoginName, m_opPassword, wstId, out customizeKey, false);

				if( loginResult == tLoginResult.LOGIN_RESULT_OK )
				{
					m_operatorInfo = OperatorRegister.GetOperatorInfo( customizeKey ) ;
				
					// On this failure the gate logon has already returned OK, but IsLoggedIn stays
					// false and no privileges are built.
					if( ! OperatorPartition.GetOperatorPartitioningConfig( m_operatorInfo.OperatorNo, out m_opPartInfo ) )
					{
						// failing to read the partitioning configuration indicates 
						// that the DB is probably not accessible.
						Trace.WriteLine( "GetOperatorPartitioningConfig failed. DB Access issue?" ) ;
						return tLoginResult.LOGIN_RESULT_DB_ERR;
					}
					m_opPrivs		= new GMSOperatorPrivileges( m_operatorInfo );
					m_bLoggedIn		= true ;
					m_wsID			= wstId ;
				}
				return loginResult;
			}
		}

		public void Logout()
		{
			// Sends the stored operator number and workstation ID; IsLoggedIn is not cleared.
			GMS_Gate.GetInstance().RegisterOperatorLogout( m_operatorInfo.OperatorNo, m_wsID );
		}
		public GMSOperatorPrivileges OperatorPrivileges
		{
			get{ return m_opPrivs; }
		}
		public PartitioningInfo PartInfo
		{
			get{ return m_opPartInfo ; }
		}
		public string DisplayName
		{
			get{ return m_operatorInfo.DisplayName ; }
		}
		public int ID
		{
			get{ return m_operatorInfo.OperatorNo ; }
		}
	}
}
