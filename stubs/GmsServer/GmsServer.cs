// Stand-in for the GMS server (not in the repo): the TCP "GMS API Port" that GMS_Gate talks to in
// socket mode. It listens on 127.0.0.1, reads one WebToGmsCommand (XML ended by a NUL byte) per
// connection, carries it out on its own in-memory state (operators, cards, groups, RTU points,
// staff, key holders, metrics) and answers with a GmsToWebResponse, then closes the connection.
// Run: mono GmsServer.exe <port> [login:password:operatorIndex ...]
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Xml.Serialization;
using WEB_2_GMS_XSD;

namespace GmsServer
{
	public class GmsServer
	{
		private TcpListener m_listener;
		private readonly object m_lock = new object();
		private readonly Dictionary<string, KeyValuePair<string, int>> m_operators = new Dictionary<string, KeyValuePair<string, int>>();
		private readonly Dictionary<string, CARDREC> m_cards = new Dictionary<string, CARDREC>();
		private readonly Dictionary<string, int> m_groups = new Dictionary<string, int>();
		private readonly Dictionary<string, PointAction> m_points = new Dictionary<string, PointAction>();
		private readonly Dictionary<string, string> m_metrics = new Dictionary<string, string>();
		private readonly Dictionary<string, Staff> m_staff = new Dictionary<string, Staff>();
		private readonly Dictionary<string, KeyHolder> m_keyHolders = new Dictionary<string, KeyHolder>();
		private int m_nextID = 1;

		/// <summary>Every command received, in order.</summary>
		public List<WebToGmsCommand> Received { get; } = new List<WebToGmsCommand>();

		public GmsServer(int port)
		{
			m_listener = new TcpListener(IPAddress.Loopback, port);
		}

		public int Port { get { return ((IPEndPoint)m_listener.LocalEndpoint).Port; } }

		public void AddOperator(string login, string password, int operatorIndex)
		{
			lock (m_lock) m_operators[login] = new KeyValuePair<string, int>(password, operatorIndex);
		}

		public void Start()
		{
			m_listener.Start();
			new Thread(Listen) { IsBackground = true }.Start();
		}

		/// <summary>Stops listening; a later Start listens on the same port again.</summary>
		public void Stop()
		{
			int port = Port;
			m_listener.Stop();
			m_listener = new TcpListener(IPAddress.Loopback, port);
		}

		private void Listen()
		{
			try
			{
				while (true)
				{
					TcpClient client = m_listener.AcceptTcpClient();
					new Thread(() => Serve(client)) { IsBackground = true }.Start();
				}
			}
			catch (SocketException) { }          // stopped
			catch (ObjectDisposedException) { }
		}

		private void Serve(TcpClient client)
		{
			using (client)
			using (NetworkStream stream = client.GetStream())
			{
				MemoryStream request = new MemoryStream();
				int b;
				while ((b = stream.ReadByte()) > 0) request.WriteByte((byte)b);
				request.Position = 0;
				WebToGmsCommand command = (WebToGmsCommand)new XmlSerializer(typeof(WebToGmsCommand)).Deserialize(request);
				GmsToWebResponse response;
				lock (m_lock)
				{
					Received.Add(command);
					response = Execute(command);
				}
				response.OperatorID = command.OperatorInfo.OperatorID;
				new XmlSerializer(typeof(GmsToWebResponse)).Serialize(stream, response);
			}
		}

		private static GmsToWebResponse Answer(string result, object item = null)
		{
			return new GmsToWebResponse { ResultCode = result, Item = item };
		}

		private static string Key(CardID id) { return id.CardCode + "/" + id.IssueNo + "/" + id.FacilityCode; }

		private GmsToWebResponse Execute(WebToGmsCommand command)
		{
			OperationType op = command.operationType;
			object item = command.Item;
			if (item is WebToGmsCommandCardCommand) item = ((WebToGmsCommandCardCommand)item).Item;
			if (item is WebToGmsCommandRTUCommand) item = ((WebToGmsCommandRTUCommand)item).Item;

			if (item is Logon)
			{
				Logon logon = (Logon)item;
				KeyValuePair<string, int> entry;
				if (!m_operators.TryGetValue(logon.LoginName ?? "", out entry) || entry.Key != logon.Password)
					return Answer("Fail");
				return Answer("Success", new GmsToWebResponseIDResult { ID = entry.Value });
			}
			if (item is CARDREC) return ExecuteCard((CARDREC)item, op);
			if (item is GAG) return ExecuteGroup("GAG", ((GAG)item).GAGPassport, op);
			if (item is GRG) return ExecuteGroup("GRG", ((GRG)item).GRGPassport, op);
			if (item is FAG) return ExecuteGroup("FAG", ((FAG)item).FAGPassport, op);
			if (item is PointCommand)
			{
				PointCommand point = (PointCommand)item;
				string key = item.GetType().Name + ":" + point.Location.SiteID + "/" + point.Location.PointID;
				if (point.Action != PointAction.Status)
				{
					m_points[key] = point.Action;
					return Answer("Success");
				}
				PointAction last;
				Solrovia.GMS_API.Data.OperationResults.ePointState state = m_points.TryGetValue(key, out last) ? StateAfter(last) : Solrovia.GMS_API.Data.OperationResults.ePointState.Off;
				return Answer("Success", new GmsToWebResponsePointStatusResult { State = state, Alarm = Solrovia.GMS_API.Data.OperationResults.ePointAlarm.NoAlarm });
			}
			if (item is Custom)
			{
				string data = ((Custom)item).CommandData ?? "";
				return Answer(data.Length % 2 == 0 && System.Text.RegularExpressions.Regex.IsMatch(data, "^[0-9A-F]*$") ? "Success" : "GeneralFailure");
			}
			if (item is GmsMetrics)
			{
				GmsMetrics metric = (GmsMetrics)item;
				string key = metric.Name + "|" + metric.ID;
				if (op == OperationType.Modify)
				{
					m_metrics[key] = metric.Value;
					return Answer("Success");
				}
				string value;
				return m_metrics.TryGetValue(key, out value) ? Answer("Success", new GmsToWebResponseGmsMetricsResult { Value = value }) : Answer("Unknown");
			}
			if (item is SiteMode)
			{
				// The mode of a site area is the metric "SiteMode" of "site/area".
				SiteMode site = (SiteMode)item;
				string mode;
				return m_metrics.TryGetValue("SiteMode|" + site.SiteID + "/" + site.AreaID, out mode)
					? Answer("Success", new GmsToWebResponseSiteModeResult { Mode = mode }) : Answer("GeneralFailure");
			}
			if (item is Staff) return ExecuteStaff((Staff)item, op);
			if (item is KeyHolder)
			{
				KeyHolder kh = (KeyHolder)item;
				bool known = m_keyHolders.ContainsKey(kh.KeyHolderID);
				if (op == OperationType.Modify) { m_keyHolders[kh.KeyHolderID] = kh; return Answer("Success"); }
				if (!known) return Answer("GeneralFailure");
				if (op == OperationType.Delete) { m_keyHolders.Remove(kh.KeyHolderID); return Answer("Success"); }
				return Answer("Success", m_keyHolders[kh.KeyHolderID]);
			}
			// Logout, sitemap shortcut, no-action event, system task, run-application task: accepted.
			return Answer(item == null ? "GeneralFailure" : "Success");
		}

		private static Solrovia.GMS_API.Data.OperationResults.ePointState StateAfter(PointAction action)
		{
			switch (action)
			{
				case PointAction.Set: return Solrovia.GMS_API.Data.OperationResults.ePointState.On;
				case PointAction.Isolate: return Solrovia.GMS_API.Data.OperationResults.ePointState.Isolated;
				case PointAction.Soak: return Solrovia.GMS_API.Data.OperationResults.ePointState.SoakOn;
				case PointAction.UnSoak: return Solrovia.GMS_API.Data.OperationResults.ePointState.SoakOff;
				case PointAction.Lock: return Solrovia.GMS_API.Data.OperationResults.ePointState.Locked;
				case PointAction.Unlock: return Solrovia.GMS_API.Data.OperationResults.ePointState.Unlocked;
				case PointAction.Access: return Solrovia.GMS_API.Data.OperationResults.ePointState.Access;
				case PointAction.Restore: return Solrovia.GMS_API.Data.OperationResults.ePointState.Restore;
				default: return Solrovia.GMS_API.Data.OperationResults.ePointState.Off;
			}
		}

		private GmsToWebResponse ExecuteCard(CARDREC card, OperationType op)
		{
			string key = Key(card.CardNumber);
			bool known = m_cards.ContainsKey(key);
			switch (op)
			{
				case OperationType.Add:
					if (known) return Answer("NonUniqueCardNo");
					if (card.ReplacedCard != null) m_cards.Remove(Key(card.ReplacedCard));
					m_cards[key] = card;
					return Answer("Success");
				case OperationType.Modify:
					if (!known) return Answer("WrongOperation");
					if (card.CardholderPhotoAdded) m_cards[key].CardholderPhoto = card.CardholderPhoto;
					else if (card.CardholderSignatureAdded) m_cards[key].CardholderSignature = card.CardholderSignature;
					else m_cards[key] = card;
					return Answer("Success");
				case OperationType.Delete:
					if (!known) return Answer("WrongOperation");
					m_cards.Remove(key);
					return Answer("Success");
				default:    // DownloadCard
					return Answer(known ? "Success" : "WrongOperation");
			}
		}

		private GmsToWebResponse ExecuteGroup(string kind, Passport passport, OperationType op)
		{
			string nameKey = kind + ":" + passport.Name;
			int id;
			if (op == OperationType.Add)
			{
				if (m_groups.ContainsKey(nameKey)) return Answer("DuplicateConfig");
				id = m_nextID++;
				m_groups[nameKey] = id;
				return Answer("Success", new GmsToWebResponseIDResult { ID = id });
			}
			if (!m_groups.ContainsValue(passport.ID)) return Answer("GeneralFailure");
			return Answer("Success", new GmsToWebResponseIDResult { ID = passport.ID });
		}

		private GmsToWebResponse ExecuteStaff(Staff staff, OperationType op)
		{
			if (op == OperationType.Add)
			{
				staff.StaffID = (m_nextID++).ToString();
				m_staff[staff.StaffID] = staff;
				return Answer("Success", new GmsToWebResponseIDResult { ID = int.Parse(staff.StaffID) });
			}
			if (staff.StaffID == null || !m_staff.ContainsKey(staff.StaffID)) return Answer("GeneralFailure");
			if (op == OperationType.Modify) m_staff[staff.StaffID] = staff;
			else if (op == OperationType.Delete) m_staff.Remove(staff.StaffID);
			else return Answer("Success", new Solrovia.GMS_API.Data.StaffUsedIn());
			return Answer("Success");
		}

		public static void Main(string[] args)
		{
			GmsServer server = new GmsServer(args.Length > 0 ? int.Parse(args[0]) : 0);
			for (int i = 1; i < args.Length; i++)
			{
				string[] op = args[i].Split(':');
				server.AddOperator(op[0], op[1], int.Parse(op[2]));
			}
			server.Start();
			Console.WriteLine("GMS server stand-in listening on 127.0.0.1:" + server.Port);
			Thread.Sleep(Timeout.Infinite);
		}
	}
}
