using System;
using System.Collections;
using Solrovia.GMS_API.Partitioning;
using Solrovia.GMS_API.ServerEnvironment;
using Solrovia.GMS_API.Web2GMS;
using Solrovia.GMS_API.Common;
using Solrovia.GMS_API.Database.GmsUsers;
using Solrovia.GMS_API.Utils;

namespace Solrovia.GMS_API.Operators
{
	internal class LoginAttemptsManager
	{
		static LoginAttemptsManager m_instance = null;
		// hashtable contains OperatorLockupInfo keyed on operatorID
		Hashtable m_operatorLockups = new Hashtable();

		LoginAttemptsManager()
		{
		}
		public static LoginAttemptsManager GetInstance()
		{
			if( m_instance == null )
				m_instance = new LoginAttemptsManager();
			return m_instance;
		}
		/// <summary>
		/// A single matching ID still inside its lockout window blocks the login. An empty array
		/// permits it.
		/// </summary>
		public bool CanLoginNow( int[] matchingIDs )
		{
			foreach( int id in matchingIDs )
			{
				if( m_operatorLockups[id] != null )
				{
					OperatorLockupInfo info = (OperatorLockupInfo)(m_operatorLockups[id]);
					if( DateTime.Now <= info.timeWhenOk )
						return false; // yes, login prohibited
				}
			}
			return true;
		}
		/// <summary>
		/// While the lockout window is still open this returns false and keeps the failed count.
		/// Otherwise it clears both the count and the lockout time.
		/// </summary>
		public bool SuccessfulLogin( int operatorID )
		{
			if( m_operatorLockups[operatorID] != null )
			{
				OperatorLockupInfo info = (OperatorLockupInfo)(m_operatorLockups[operatorID]);
				if( DateTime.Now <= info.timeWhenOk )
					return false;
				// do not take it as an error if the operator is not there
				// because it could have been cleared by a Window system operator
				info.Reset();
				// OperatorLockupInfo is a struct, so the reset copy must be written back into the
				// table or the change is lost.
				m_operatorLockups[operatorID] = info;
			}
			return true;
		}
		/// <summary>
		/// Every matched ID has its failed count raised first. Then, as soon as any one of them
		/// reaches logAttempts, all matched IDs are locked (when lockup is enabled) and the scan
		/// stops. Example: with logAttempts 3 and lockupTime 5, the third failure sets timeWhenOk
		/// to now plus 5 minutes.
		/// </summary>
		public void UnsuccessfulLogin( int[] matchedIDs )
		{
			if( matchedIDs == null || matchedIDs.Length == 0 )
				return;

			SystemParametersManager mgr = new SystemParametersManager();
			SystemParameters sysParams = mgr.GetSysParamsBlock();
			int logAttempts = sysParams.logAttempts;
			int lockupTime = sysParams.lockupTime;
			bool lockupOperators = sysParams.lockupOperators;

			foreach( int customizedID in matchedIDs )
			{
				if( m_operatorLockups[customizedID] == null )
				{
					// the first time we encountered this operatorID, 
					// it implies this is the first login attempt
					m_operatorLockups[customizedID] = new OperatorLockupInfo( customizedID );
				}
				OperatorLockupInfo info = (OperatorLockupInfo)(m_operatorLockups[customizedID]);
				info.failedCount += 1;
				m_operatorLockups[customizedID] = info;
			}
			foreach( int customizedID in matchedIDs )
			{
				OperatorLockupInfo info = (OperatorLockupInfo)(m_operatorLockups[customizedID]);
				if( info.failedCount >= logAttempts )
				{
					if( lockupOperators )
					{
						foreach( int opId in matchedIDs )
						{
							if( m_operatorLockups[opId] == null )
							{
								// the first time we encountered this operatorID, 
								// it implies this is the first login attempt
								m_operatorLockups[opId] = new OperatorLockupInfo( opId );
							}
							info = (OperatorLockupInfo)(m_operatorLockups[opId]);
							// TimeSpan(days, hours, minutes, seconds, milliseconds), so lockupTime
							// is taken in minutes.
							info.timeWhenOk = DateTime.Now + new TimeSpan(0, 0, lockupTime, 0, 0);
							m_operatorLockups[opId] = info;
						}
					}
					return;
				}
			}
		}
		public void Persist()
		{
		}
		public void ReadFromStorage()
		{
		}
		/// <summary>
		/// A timeWhenOk of DateTime.MinValue means no lockout, since every current time is past it.
		/// </summary>
		struct OperatorLockupInfo
		{
			public int operatorID;
			public int failedCount;
			public DateTime timeWhenOk;

			public OperatorLockupInfo( int id )
			{	
				operatorID = id;
				failedCount = 0;
				timeWhenOk = DateTime.MinValue;
			}
			public void Reset() { failedCount = 0; timeWhenOk = DateTime.MinValue; }
		};
	}
}
