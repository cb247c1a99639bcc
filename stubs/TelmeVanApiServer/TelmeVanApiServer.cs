// Stand-in for the TelmeVan API server (not in the repo; the real one commands the controllers).
// It hosts the QueryAPI, ActionAPI and StatusAPI on 127.0.0.1 over net.tcp without security (the
// binding Mono's WCF serves), one port each, at the paths ServiceUrlHelper builds. Users are the
// SysUser rows of the PremiSys data context (the in-memory one here), checked with 026's
// PasswordUtility; reads come from that context through 026/029; actions are kept, not carried
// out; a door or controller status request sends the node's status, as last set, to every StatusAPI
// subscriber.
// Run: mono TelmeVanApiServer.exe <queryPort> <actionPort> <statusPort> [user:password ...]
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using TelmeVan;
using TelmeVan.API.Enums;
using TelmeVan.API.Objects;
using TelmeVan.Utilities;
using Premisys = TelmeVan.Premisys;

namespace TelmeVanApiServer
{
	[ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
	public class TelmeVanApiServer : IQueryAPI, IActionAPI, IStatusAPI, IDisposable
	{
		private readonly object m_lock = new object();
		private readonly List<ServiceHost> m_hosts = new List<ServiceHost>();
		private readonly List<IStatusAPICallback> m_subscribers = new List<IStatusAPICallback>();
		private readonly Dictionary<Tuple<short, short>, StatusEventArgs> m_statuses = new Dictionary<Tuple<short, short>, StatusEventArgs>();

		/// <summary>Every action received, in order, as "operation namespace/node arguments".</summary>
		public List<string> Actions { get; } = new List<string>();

		public TelmeVanApiServer(int queryPort, int actionPort, int statusPort)
		{
			Host(typeof(IQueryAPI), queryPort, "QueryAPI");
			Host(typeof(IActionAPI), actionPort, "ActionAPI");
			Host(typeof(IStatusAPI), statusPort, "StatusAPI");
		}

		private void Host(Type contract, int port, string path)
		{
			var host = new ServiceHost(this);
			host.AddServiceEndpoint(contract, new NetTcpBinding(SecurityMode.None), string.Format("net.tcp://127.0.0.1:{0}/{1}", port, path));
			host.Open();
			m_hosts.Add(host);
		}

		/// <summary>A free TCP port on 127.0.0.1.</summary>
		public static int FreePort()
		{
			var listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			int port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();
			return port;
		}

		/// <summary>Sets what the controller reports for the node the status is about.</summary>
		public void SetStatus(StatusEventArgs status)
		{
			lock (m_lock)
				m_statuses[Tuple.Create(status.Node[0].NamespaceId, status.Node[0].NodeId)] = status;
		}

		private static Premisys.SysUser FindUser(string name)
		{
			return PremisysDataContextWrapper.DataContext.SysUsers.FirstOrDefault(u => u.Name == name);
		}

		private static void Authorize(string authUserName, string password)
		{
			var user = FindUser(authUserName);
			if (user == null || !PasswordUtility.VerifyPassword(password, user.Salt, user.Password))
				throw new FaultException("Invalid user name or password");
		}

		// A stored hash of the newer form starts with ":1:"; the client then sends the password itself.
		public string GetUserSalt(string userId)
		{
			var user = FindUser(userId);
			if (user == null)
				return string.Empty;
			return user.Password.StartsWith(":1:") ? ":1:" : user.Salt;
		}

		public UserValidationResult ValidateUser(string userId, string hashPassword)
		{
			var user = FindUser(userId);
			if (user == null)
				return UserValidationResult.InvalidUser;
			bool valid = user.Password.StartsWith(":1:")
				? PasswordUtility.VerifyPassword(hashPassword, user.Salt, user.Password)
				: hashPassword == user.Password;
			return valid ? UserValidationResult.Valid : UserValidationResult.InvalidPassword;
		}

		public Site SiteRead(string authUserName, string password, short siteId)
		{
			Authorize(authUserName, password);
			var site = Premisys.Site.Read(siteId);
			return site == null ? null : new Site(site);
		}

		public bool StatusRequest_Door(string authUserName, string password, short namespaceId, short nodeId)
		{
			Authorize(authUserName, password);
			StatusEventArgs status;
			IStatusAPICallback[] subscribers;
			lock (m_lock)
			{
				if (!m_statuses.TryGetValue(Tuple.Create(namespaceId, nodeId), out status))
					return false;
				subscribers = m_subscribers.ToArray();
			}
			foreach (var subscriber in subscribers)
			{
				try
				{
					subscriber.OnStatusEvent(status);
				}
				catch (Exception)
				{
					// The subscriber has left (its channel closed or aborted): it is dropped, the
					// others are still served.
					lock (m_lock)
						m_subscribers.Remove(subscriber);
				}
			}
			return true;
		}

		public bool StatusRequest_Controller(string authUserName, string password, short namespaceId, short nodeId)
		{
			return StatusRequest_Door(authUserName, password, namespaceId, nodeId);
		}

		public void ExecuteAction_MomentaryUnlock(string authUserName, string password, short nameSpaceId, short nodeId, short floorNumber, short strikeTime, short heldOpenTime, short preAlarmTime, string deviceName)
		{
			Authorize(authUserName, password);
			lock (m_lock)
				Actions.Add(string.Format("ExecuteAction_MomentaryUnlock {0}/{1} floor={2} strike={3} heldOpen={4} preAlarm={5} device={6}",
					nameSpaceId, nodeId, floorNumber, strikeTime, heldOpenTime, preAlarmTime, deviceName));
		}

		public bool Subscribe(string authUserName, string password)
		{
			Authorize(authUserName, password);
			var callback = OperationContext.Current.GetCallbackChannel<IStatusAPICallback>();
			lock (m_lock)
				m_subscribers.Add(callback);
			return true;
		}

		public bool Unsubscribe()
		{
			var callback = OperationContext.Current.GetCallbackChannel<IStatusAPICallback>();
			lock (m_lock)
				return m_subscribers.Remove(callback);
		}

		public void Dispose()
		{
			foreach (var host in m_hosts)
				host.Abort();
		}

		public static void Main(string[] args)
		{
			using (PremisysDataContextWrapper.UseMemoryContext())
			{
				var db = PremisysDataContextWrapper.DataContext;
				foreach (var user in args.Skip(3).Select(a => a.Split(new[] { ':' }, 2)))
					db.SysUsers.InsertOnSubmit(new Premisys.SysUser { User_ID = Guid.NewGuid(), Name = user[0], Password = PasswordUtility.CreatePasswordHash(user[1]) });
				db.SubmitChanges();
				using (new TelmeVanApiServer(int.Parse(args[0]), int.Parse(args[1]), int.Parse(args[2])))
				{
					Console.WriteLine("TelmeVan API stand-in on 127.0.0.1, ports {0} {1} {2}; Enter ends it.", args[0], args[1], args[2]);
					Console.ReadLine();
				}
			}
		}
	}
}
