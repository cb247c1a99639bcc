/*
 * Tracks logged-on licensing users in a dictionary keyed by LicensingUser.Key and compares them
 * against an abstract TotalLicenseCount. Logon builds a user through the virtual CreateUser and
 * refuses it when no license is free. A repeat logon for the same key updates the stored entry
 * instead of taking a second license. Reading LoggedOnUserCount pings every user's callback and
 * drops any that fail or time out, recording the dropped user in abstract properties.
 * AvailableLicenseCount and HasAvailableLicense both go through that count, so every availability
 * check can also prune users.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Security.Principal;
using System.Threading;

namespace TelmeVan.Licensing
{
    public abstract class LicensingManagerBase : ILicensingManager
    {
        private readonly Dictionary<string, LicensingUser> _loggedOnUsers;
        /// <summary>
        /// Milliseconds each ping thread is given before the user is treated as unreachable.
        /// </summary>
        private const int pingTimeout = 1000;

        protected LicensingManagerBase()
        {
            _loggedOnUsers = new Dictionary<string, LicensingUser>();
        }

        public virtual int AvailableLicenseCount
        {
            // For example, a total of 10 with 3 users logged on gives 7; the result goes negative
            // if the total falls below the number logged on.
            get { return TotalLicenseCount - LoggedOnUserCount; }
        }

        public virtual bool HasAvailableLicense
        {
            get { return AvailableLicenseCount > 0; }
        }

        [Localizable(false)]
        public virtual int LoggedOnUserCount
        {
            get
            {
                // LoggedOnUsers returns a new list, so RemoveUser inside this loop does not
                // disturb the enumeration.
                foreach (var user in LoggedOnUsers)
                {
                    var currentUser = user as LicensingUser;
                    if(currentUser == null)
                    {
                        throw new InvalidCastException("LicensingUser cast exception.");
                    }
                    Exception pingException = null;

                    
                    // The ping runs on its own thread so a hanging callback costs at most
                    // pingTimeout; users are pinged one after another, so n users can take up to n
                    // seconds.
                    Thread pingThread = new Thread(() =>
                         {
                             try
                             {
                                 currentUser.ClientCallbacks.TestConnection();
                             }
                             catch (Exception ex)
                             {
                                 //don't throw exception here because we don't want to interface with the user.
                                 pingException = ex;
                             }
                             return;
                         });
                    pingThread.Start();

                    // A timed-out Join short-circuits the check; the user is removed either on
                    // timeout or when the callback threw.
                    if (!pingThread.Join(pingTimeout) || pingException != null)
                    {
                        this.RemoveUser(currentUser);
                        // Each removal overwrites these three values, so after the loop they
                        // describe only the last user dropped.
                        bRemoveUserFlag = true;
                        sRemoveUserName = currentUser.UserName;
                        sRemoveUserComputer = currentUser.MachineName;
                    }
                }

                return _loggedOnUsers.Count;
            }
        }

        /// <summary>
        /// Returns a snapshot copy of the values; changes to the returned list do not affect the
        /// dictionary.
        /// </summary>
        public ICollection LoggedOnUsers { get { return new List<LicensingUser>(_loggedOnUsers.Values); } }

        public abstract int TotalLicenseCount { get; set; }

        /// <summary>
        /// Resolved against the current working directory on each read, so the path follows any
        /// change to Environment.CurrentDirectory.
        /// </summary>
        public string DefaultDataFilePath { get { return Path.Combine(Environment.CurrentDirectory, "LicensingServices.dat"); } }

        [Localizable(false)]
        public virtual LicensingUser Logon(IPrincipal principal, string machineName,
        ILicensingClientCallbacks clientCallbacks)
        {
            if (principal == null)
            {
                throw new ArgumentNullException("principal");
            }
            if (string.IsNullOrEmpty(machineName))
            {
                throw new ArgumentException("Machine name cannot be empty.");
            }
            // Validation happens here; the protected Logon overload then applies the
            // license-availability rules.
            return Logon(CreateUser(principal, machineName, clientCallbacks));
        }

        public virtual LicensingUser Logoff(string userName, string machineName)
        {
            // GetUser returns null for an unknown user, and RemoveUser(null) returns null, so
            // logging off someone not logged on yields null.
            return Logoff(GetUser(userName, machineName));
        }

        public virtual LicensingUser Logoff(LicensingUser user)
        {
            return this.RemoveUser(user);
        }

        public virtual LoggedOnUserData GetLoggedOnUserInfo()
        {
            var dataSet = new LoggedOnUserData();

            foreach (var user in _loggedOnUsers.Values)
            {
                // Adds one row per stored user without pinging, so users that would fail a ping
                // are still listed.
                dataSet.UserInfo.AddUserInfoRow(user.UserName, user.MachineName, user.LogonTimeFormatted,
                    user.PreviousLogonTimeList);
            }
            return dataSet;
        }

        [Localizable(false)]
        public virtual bool IsLicenseConsumedByUser(string userName, string machineName)
        {
            if (string.IsNullOrEmpty(userName))
            {
                throw new ArgumentException("userName");
            }
            if (string.IsNullOrEmpty(machineName))
            {
                throw new ArgumentException("machineName");
            }
            return GetUser(userName, machineName) != null;
        }

        protected virtual LicensingUser CreateUser(IPrincipal principal, string machineName,
            ILicensingClientCallbacks clientCallbacks)
        {
            return new LicensingUser(principal, machineName, clientCallbacks);
        }

        protected virtual LicensingUser Logon(LicensingUser user)
        {
            // Returns null both for a null user and when no license is free; the
            // HasAvailableLicense check pings every stored user first.
            if (user != null && HasAvailableLicense)
            {
                LicensingUser existingUser = GetUser(user.UserName, user.MachineName);
                if (existingUser == null)
                {
                    user.SetLogonTime();
                    // With CitrixCompatibility enabled the user receives a logon time and is
                    // returned but never stored, so it consumes no license and GetUser will not
                    // find it later.
                    if (!AppContext.One.IsFeatureEnabled(LicensedFeature.CitrixCompatibility))
                    {
                        AddUser(user);
                    }
                    return user;
                }
                // Same key already stored: the existing entry takes the new logon details and is
                // returned, so no second license is used.
                existingUser.UpdateLogonOverExisting(user);
                return existingUser;
            }
            return null;
        }

        protected bool HasUser(LicensingUser user)
        {
            return user != null && _loggedOnUsers.ContainsKey(user.Key);
        }

        protected LicensingUser AddUser(LicensingUser user)
        {
            // A duplicate key returns null here instead of letting Dictionary.Add throw.
            if (user != null && !HasUser(user))
            {
                _loggedOnUsers.Add(user.Key, user);
                return user;
            }
            return null;
        }

        protected LicensingUser RemoveUser(LicensingUser user)
        {
            if (user != null && HasUser(user))
            {
                _loggedOnUsers.Remove(user.Key);
                return user;
            }
            return null;
        }

        public LicensingUser GetUser(string userName, string machineName)
        {
            LicensingUser user;
            return _loggedOnUsers.TryGetValue(LicensingUser.CreateKey(userName, machineName), out user) ? user : null;
        }

        /// <summary>
        /// Removes by raw key; a key that is not present is ignored.
        /// </summary>
        public void RemoveUser(string userKey)
        {
            if (_loggedOnUsers.ContainsKey(userKey))
            {
                _loggedOnUsers.Remove(userKey);
            }
        }


        /// <summary>
        /// Written by LoggedOnUserCount whenever a user is dropped; storage is left to the derived
        /// class.
        /// </summary>
        public abstract bool bRemoveUserFlag { get; set; }
        public abstract string sRemoveUserName { get; set; }
        public abstract string sRemoveUserComputer { get; set; }
        
    }
}
