/*
 * Turns a GMS reply into result values. GetResult fills m_XmlResultCode and m_Item, either from
 * Result if it was assigned or by polling for the reply file. ParseResult then maps the code text
 * onto a result enum. Each derived class picks its enum and reads its own data out of m_Item.
 * GetOperationResult or GetCommonOperationResult must therefore run before properties such as ID,
 * KeyHolderInfo or State, which read m_Item and show only defaults until then.
 */
using System;
using System.IO;
using System.Threading;
using System.Xml.Serialization;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.OperationResults;
using WEB_2_GMS_XSD;

namespace Solrovia.GMS_API.Web2GMS
{
	/// <summary>
	/// The reply to one command, tied to it by operator id and timestamp. In socket mode GMS_Gate
	/// sets Result; in file mode GetResult waits up to Timeout seconds for
	/// Gms2WebRsp_{operatorID}_{timestamp}.xml in the GMS2Web folder. No reply reads as
	/// "GeneralFailure".
	/// </summary>
	public class Gms2WebResponse
	{
		private const int DefaultTimeout = 10;

		protected int m_operatorID;
		protected string m_timestamp;
		protected string m_XmlResultCode;
		protected object m_Item;
		/// <summary>
		/// Tells an assigned Result, even a null one, apart from no assignment at all, so an empty
		/// socket reply is not followed by file polling.
		/// </summary>
		private bool m_resultSet;
		private GmsToWebResponse m_result;

		public Gms2WebResponse(int operatorID, string timestamp, int timeout)
		{
			m_operatorID = operatorID;
			m_timestamp = timestamp;
			Timeout = timeout;
		}

		public Gms2WebResponse(int operatorID, string timestamp) : this(operatorID, timestamp, DefaultTimeout) { }

		/// <summary>Seconds to wait for the reply.</summary>
		public int Timeout { get; }

		public GmsToWebResponse Result
		{
			get { return m_result; }
			set { m_result = value; m_resultSet = true; }
		}

		public void GetResult()
		{
			if (!m_resultSet)
				Result = ReadResponseFile();
			m_XmlResultCode = m_result == null ? "GeneralFailure" : m_result.ResultCode;
			m_Item = m_result?.Item;
		}

		private GmsToWebResponse ReadResponseFile()
		{
			// For operator 7 and timestamp "abc", this waits for Gms2WebRsp_7_abc.xml.
			string file = WebInterfaceFolder.ResponsePath() + "\\Gms2WebRsp_" + m_operatorID + "_" + m_timestamp + ".xml";
			DateTime until = DateTime.Now.AddSeconds(Timeout);
			// The do-while checks once even with a Timeout of 0; at 100 ms per pass, the default
			// 10 seconds gives about 100 checks.
			do
			{
				if (File.Exists(file))
				{
					try
					{
						GmsToWebResponse response;
						// FileShare.None makes the open fail with IOException while the writer
						// still holds the file, and the loop tries again. A file that opens but is
						// not valid XML makes Deserialize throw InvalidOperationException, which
						// is not caught here.
						using (FileStream fs = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None))
							response = (GmsToWebResponse)new XmlSerializer(typeof(GmsToWebResponse)).Deserialize(fs);
						// Deleting the file once it has been read leaves nothing for a later poll
						// with the same name.
						File.Delete(file);
						return response;
					}
					catch (IOException) { }   // still being written
				}
				Thread.Sleep(100);
			} while (DateTime.Now < until);
			return null;
		}

		/// <summary>The result code read as T; an unknown code reads as otherwise.</summary>
		protected T ParseResult<T>(T otherwise) where T : struct
		{
			GetResult();
			T code;
			// Enum.TryParse also accepts digits, so IsDefined is what turns "99" into otherwise. A
			// name like "Success" maps to that member when T has one, and an unknown name or a
			// null code gives otherwise.
			return Enum.TryParse(m_XmlResultCode, out code) && Enum.IsDefined(typeof(T), code) ? code : otherwise;
		}

		public eCommonOperationResult GetCommonOperationResult()
		{
			return ParseResult(eCommonOperationResult.GeneralFailure);
		}
	}

	internal class Gms2WebResponse_CardCmd : Gms2WebResponse
	{
		public Gms2WebResponse_CardCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }

		public eCardOperationResult GetOperationResult() { return ParseResult(eCardOperationResult.GeneralFailure); }
	}

	/// <summary>Reply to an add or modify of a GAG, GRG or FAG: the result and the group's id.</summary>
	internal class Gms2WebResponse_IdCmd<T> : Gms2WebResponse where T : struct
	{
		private T m_resultCode;

		public Gms2WebResponse_IdCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }

		public T GetOperationResult()
		{
			// The fallback is looked up by name, so T must be an enum with a GeneralFailure
			// member, or Enum.Parse throws before any reply is read.
			m_resultCode = ParseResult((T)Enum.Parse(typeof(T), "GeneralFailure"));
			return m_resultCode;
		}

		public T ResultCode { get { return m_resultCode; } }

		/// <summary>
		/// Returns 0 whenever the reply's item is not an IDResult.
		/// </summary>
		protected int ID { get { return m_Item is GmsToWebResponseIDResult ? ((GmsToWebResponseIDResult)m_Item).ID : 0; } }
	}

	internal class Gms2WebResponse_GagCmd : Gms2WebResponse_IdCmd<eGagOperationResult>
	{
		public Gms2WebResponse_GagCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }
		public int GagID { get { return ID; } }
	}

	internal class Gms2WebResponse_GrgCmd : Gms2WebResponse_IdCmd<eGrgOperationResult>
	{
		public Gms2WebResponse_GrgCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }
		public int GrgID { get { return ID; } }
	}

	internal class Gms2WebResponse_FagCmd : Gms2WebResponse_IdCmd<eFagOperationResult>
	{
		public Gms2WebResponse_FagCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }
		public int FagID { get { return ID; } }
	}

	internal class Gms2WebResponse_StaffCmd : Gms2WebResponse_IdCmd<eStaffOperationResult>
	{
		public Gms2WebResponse_StaffCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }
		/// <summary>
		/// The int is cut to 16 bits, so an ID of 70000 would read as 4464.
		/// </summary>
		public ushort StaffID { get { return (ushort)ID; } }
		public StaffUsedIn StaffUsedIn { get { return m_Item as StaffUsedIn; } }
	}

	internal class Gms2WebResponse_RequestLogonCmd : Gms2WebResponse_IdCmd<eLogonOperationResult>
	{
		public Gms2WebResponse_RequestLogonCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }
		public int OperatorIndex { get { return ID; } }
	}

	internal class Gms2WebResponse_KeyHolderCmd : Gms2WebResponse
	{
		public Gms2WebResponse_KeyHolderCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }

		public eKeyHolderOperationResult GetOperationResult() { return ParseResult(eKeyHolderOperationResult.GeneralFailure); }

		public KeyHolderInfo KeyHolderInfo
		{
			get
			{
				KeyHolder kh = m_Item as KeyHolder;
				if (kh == null) return null;
				// The reply's key-holder ID text goes back through KeyHolderUniqueID, so text not
				// in "site/area/contact" form throws here.
				return new KeyHolderInfo(new KeyHolderUniqueID(kh.KeyHolderID)) { Name = kh.Name, Position = kh.Position, StaffID = kh.StaffID };
			}
		}
	}

	internal class Gms2WebResponse_RTUPointCmd : Gms2WebResponse
	{
		public Gms2WebResponse_RTUPointCmd(int operatorID, string timestamp) : base(operatorID, timestamp) { }

		public eRTUOperationResult GetOperationResult() { return ParseResult(eRTUOperationResult.GeneralFailure); }

		private GmsToWebResponsePointStatusResult Status { get { return m_Item as GmsToWebResponsePointStatusResult; } }
		/// <summary>
		/// Both State and Alarm read Unknown when the reply carried no point status.
		/// </summary>
		public ePointState State { get { return Status == null ? ePointState.Unknown : Status.State; } }
		public ePointAlarm Alarm { get { return Status == null ? ePointAlarm.Unknown : Status.Alarm; } }
	}
}
