using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Principal;
using TelmeVan.Text;

namespace TelmeVan.Licensing
{
	[Serializable]
	public class LicensingUser
	{
		public LicensingUser(IPrincipal principal, string machineName, ILicensingClientCallbacks clientCallbacks)
		{
			if (principal == null)
				throw new ArgumentNullException("principal");
			
			if (machineName == null)
				throw new ArgumentNullException("machineName");
			
			if (clientCallbacks == null)
				throw new ArgumentNullException("clientCallbacks");
			
			this._principal = principal;
			// The name is copied once here, and the key, Equals and Description all use this copy.
			this._userName = principal.Identity.Name;
			
			this._machineName = machineName;
			this._clientCallbacks = clientCallbacks;
			// MinValue means no logon yet, and UpdateLogonOverExisting archives no time while it
			// holds.
			this._logonTime = DateTime.MinValue;
			
			// Must follow the assignment of _userName, because UserName reads that field. For user
			// "user" on machine "host" the key is "user:host".
			this._key = CreateKey(UserName, machineName);
			
			this._previousLogonTimeStrings = new List<string>();
		}

	    public string UserName { get { return _userName; } }
	    public IPrincipal Principal { get { return _principal; } }
		
		public string MachineName { get { return _machineName; } }
		public DateTime LogonTime { get { return _logonTime; } }
		public string LogonTimeFormatted { get { return LogonTime.ToString(TimeFormat); } }

		[Localizable(false)]
		public static string TimeFormat = "MM/dd/yyyy HH:mm:ss";
		
		public ILicensingClientCallbacks ClientCallbacks { get { return _clientCallbacks; } }
		
		public string Key { get { return _key; } }

		/// <summary>
		/// Earlier times are kept as formatted strings, so a later change to TimeFormat affects
		/// only entries added after it.
		/// </summary>
		public string PreviousLogonTimeList { get { return TextHelper.Instance.Delimit(this._previousLogonTimeStrings, ", "); } }

		[Localizable(false)]
		public string Description
		{
			get
			{
				return string.Format("{0} on {1} at {2}",
					this.UserName,
					this.MachineName,
					this.LogonTimeFormatted
					);
			}
		}
		
		[Localizable(false)]
		public static string CreateKey(string userName, string machineName)
		{
			return string.Format("{0}:{1}", userName, machineName);
		}
		
		public DateTime SetLogonTime()
		{
			_logonTime = DateTime.Now;
			
			return _logonTime;
		}
		
		[Localizable(false)]
		public void UpdateLogonOverExisting(LicensingUser newUser)
		{
			// Capture the new object's identity.
			this._clientCallbacks = newUser.ClientCallbacks;

			// Capture old logon time and keep it around if it's valid.
			if (_logonTime > DateTime.MinValue)
			{
				// This has to run before _logonTime is overwritten, because LogonTimeFormatted
				// reads the current value.
				_previousLogonTimeStrings.Add(LogonTimeFormatted);
			}

			// NOTE:
			// We do not transfer over the _principal member value,
			// because, by definition, the new logon has a different
			// password and therefore a different principal (in the
			// Windows sense). This would be a problem only if we needed
			// to propagate out changes in the principal, such as a change
			// of password, etc. However, the main WinForms interface
			// (IDCardService.Administration.exe) will work just fine as long
			// there is some principal object, and actually we're never going
			// to need to refer to it in the licensing service.

			// Update the logon time since we've established a new logon.
			_logonTime = DateTime.Now;

			// Add entry to diagnostics file for production debugging.
			try
			{
				string s = "LicensingUser.UpdateLogonOverExisting: " + newUser.Key;

				Trace.WriteLine(s);
				AppContext.One.Logger.Log(s);
			}
			catch
			{
				// Don't propagate an exception along for diagnostics.
			}
		}

		// From: https://msdn.microsoft.com/en-us/library/ms173147.aspx
		public override bool Equals(object obj)
		{
			// If parameter is null, return false.
			if (obj == null)
			{
				return false;
			}

			// If parameter cannot be cast to LicensingUser, return false.
			LicensingUser user = obj as LicensingUser;
			if (user == null)
			{
				return false;
			}

			// Return true if the fields match:
			return (UserName == user.UserName) && (MachineName == user.MachineName);
		}

		/// <summary>
		/// Hashes the same name and machine pair that Equals compares, so equal users always get
		/// equal hashes. Neither name changes after construction, so the hash stays stable.
		/// </summary>
		public override int GetHashCode()
		{
			return Key.GetHashCode();
		}
		
		private IPrincipal _principal;

	    private string _userName;
	    private string _machineName;
		private ILicensingClientCallbacks _clientCallbacks;
		private DateTime _logonTime;
		private string _key;
		private List<string> _previousLogonTimeStrings;
	}
}
