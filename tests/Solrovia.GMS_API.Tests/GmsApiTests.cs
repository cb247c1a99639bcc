using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.AccessControl.AccessCard;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.Files;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.ServerEnvironment;
using Solrovia.GMS_API.Web2GMS;
using Xunit;

namespace Solrovia.GMS_API.Tests
{
	public class GmsApiTests
	{
		/// <summary>
		/// Reading Instance creates the share folders, starts the server and registers the share as
		/// environment provider, once for the whole run. Files written by one test stay on the
		/// share for the others.
		/// </summary>
		private static readonly GmsShare Share = GmsShare.Instance;
		private static readonly SourceOfAction Soa = new SourceOfAction("tests", 7, "1");

		private static GmsOperatorInfo Operator(short number, string name, uint userAccess0)
		{
			GmsOperatorInfo info = new GmsOperatorInfo
			{
				OperatorNo = number, DisplayName = name, UserAccess = new uint[16], UserAccess1 = new uint[16],
				XDate = new byte[3], VoiceCode = new byte[9], PWXDate = new byte[3]
			};
			// 0x4000 is 4 shifted left by 12 bits, so only nibble 3 (bits 12 to 15) of the first
			// word is non-zero; only Operator(7, ...) passes it, and the other two records pass 0.
			info.UserAccess[0] = userAccess0;
			return info;
		}

		/// <summary>
		/// Records follow the header in file order: Bob is index 0, Carol index 1 and Alice A.
		/// index 2. GmsShare registers "alice" on the server with index 2, which is how the login
		/// test reaches operator 7.
		/// </summary>
		private static void WriteOperatorCfg()
		{
			using (FileStream fs = File.Create(Share.PathOf("Customer", "Operator.cfg")))
			{
				byte[] header = GmsShare.Bytes(new ConfigHeader { Header = "OPERATOR", NumberOfEntries = 3, Version = 1, Others = new byte[3] });
				fs.Write(header, 0, header.Length);
				// Record 2 may run controller commands: nibble PL_SITEMAP (3) holds EXEC_MODE (4).
				foreach (GmsOperatorInfo info in new[] { Operator(5, "Bob", 0), Operator(6, "Carol", 0), Operator(7, "Alice A.", 0x4000) })
				{
					byte[] record = GmsShare.Bytes(info);
					fs.Write(record, 0, record.Length);
				}
			}
		}

		[Fact]
		public void OperatorLogsOnThroughTheGateAndReadsItsRecordAndPrivileges()
		{
			WriteOperatorCfg();

			Assert.Equal(tLoginResult.LoginUnknownFailure, new GMSOperator("alice", "wrong").Login(1));

			GMSOperator op = new GMSOperator("alice", "secret");
			// The gate accepts the logon and the record of index 2 is read; the partitioning is in
			// the GMS database, which does not run here.
			Assert.Equal(tLoginResult.LOGIN_RESULT_DB_ERR, op.Login(1));
			// ID and DisplayName are filled from record 2 even though the login as a whole
			// returned a database error and IsLoggedIn stays false.
			Assert.Equal(7, op.ID);
			Assert.Equal("Alice A.", op.DisplayName);
			Assert.False(op.IsLoggedIn);

			op.Logout();
			// Logout still sends a Logout command tagged with operator ID 7, although the operator
			// never became logged in.
			Assert.Contains(Share.Server.Received, c => c.Item is WEB_2_GMS_XSD.Logout && c.OperatorInfo.OperatorID == 7);

			Assert.True(new GMSOperatorPrivileges(OperatorRegister.GetOperatorInfo(2)).CanExecControllerCommands());
			Assert.False(new GMSOperatorPrivileges(OperatorRegister.GetOperatorInfo(1)).CanExecControllerCommands());
		}

		[Fact]
		public void NamedIDsWithoutIDsCompareByName()
		{
			// An instance made with ID 4 and then cleared is not equal to one made without an ID,
			// so equality depends on more than the current ID and name. Two made without an ID
			// match by name regardless of case.
			NamedID cleared = new NamedID(NamedIDType.eUserType, 4, "Staff");
			cleared.ID = NamedID.UNDEFINED_ID;
			Assert.False(cleared == new NamedID(NamedIDType.eUserType, NamedID.UNDEFINED_ID, "Staff"));
			Assert.True(new NamedID(NamedIDType.eUserType, NamedID.UNDEFINED_ID, "staff") == new NamedID(NamedIDType.eUserType, NamedID.UNDEFINED_ID, "STAFF"));
		}

		[Fact]
		public void KeyHoldersOfAPartitionedOperatorAreLimitedToItsSites()
		{
			Partitioning.PartitioningInfo sites = new Partitioning.PartitioningInfo(new short[] { 10, 20 }, null, null, null, null, "North");
			// The clause is compared exactly, leading and trailing spaces included, with 10 and 20
			// as the bounds.
			Assert.Equal(" ((RtuNo between 10 and 20) )", Database.KeyHolders.KeyHolderSearch.CreateWhereClauseForSiteRangePartitioning(sites));
		}

		[Fact]
		public void SystemParametersAreReadFromTheEncodedHeaderFile()
		{
			GmsSystemParameters parameters = new GmsSystemParameters { Flags1 = 0x0203, logFlags = 8, logAttempts = 3, lockupTime = 5 };
			// Each byte[] field gets the length from its MarshalAs SizeConst, so the structure can
			// be packed with its fixed-size arrays in place.
			foreach (var field in typeof(GmsSystemParameters).GetFields().Where(f => f.FieldType == typeof(byte[])))
			{
				var size = (System.Runtime.InteropServices.MarshalAsAttribute)Attribute.GetCustomAttribute(field, typeof(System.Runtime.InteropServices.MarshalAsAttribute));
				field.SetValue(parameters, new byte[size.SizeConst]);
			}
			// Each packed byte is XORed with 0xB5, the encoded form GetSysParamsBlock must undo;
			// XOR with the same byte again restores the structure.
			byte[] bytes = GmsShare.Bytes(parameters).Select(b => (byte)(b ^ 0xB5)).ToArray();
			File.WriteAllBytes(Share.PathOf("Customer", "HEADER.DAT"), bytes);

			SystemParameters read = new SystemParametersManager().GetSysParamsBlock();

			Assert.True(read.PartitioningON);
			Assert.Equal(3, read.logAttempts);
			Assert.Equal(5, read.lockupTime);
			Assert.True(read.lockupOperators);
			Assert.False(read.lockupService);
		}

		[Fact]
		public void FilesAreSavedReadAndListedOnTheShare()
		{
			GMSFile servers = new GmsServersConfigFile();
			Assert.Equal(eGmsFileOperationResult.Destination_file_not_found, servers.RetrieveFileBytes(DateTime.MinValue, out DateTime stamp, out byte[] bytes));

			Assert.Equal(eGmsFileOperationResult.FileOperationOk, servers.AcceptFileBytes(new byte[] { 1, 2, 3 }, out DateTime saved));
			// DateTime.MinValue as the caller's stamp makes any copy on the share newer, so the
			// saved bytes come back. Passing the stamp from AcceptFileBytes instead gives
			// Destination_file_is_actual.
			Assert.Equal(eGmsFileOperationResult.FileOperationOk, servers.RetrieveFileBytes(DateTime.MinValue, out stamp, out bytes));
			Assert.Equal(new byte[] { 1, 2, 3 }, bytes);
			// A copy as new as the share's is not sent again.
			Assert.Equal(eGmsFileOperationResult.Destination_file_is_actual, servers.RetrieveFileBytes(saved, out stamp, out bytes));
			// The common ini is the one the gate reads its port from.
			Assert.Equal(eGmsFileOperationResult.FileOperationOk, new GmsCommonIni().RetrieveFileBytes(DateTime.MinValue, out stamp, out bytes));
			Assert.Contains("GMS API Port=" + Share.Server.Port, System.Text.Encoding.ASCII.GetString(bytes));

			File.WriteAllText(Share.PathOf("Customer", "CardAcc", "CDFs", "badge.cdf"), "x");
			File.WriteAllText(Share.PathOf("Customer", "CardAcc", "CDFs", "notes.txt"), "x");
			Assert.Equal(new[] { "badge.cdf" }, GMSFile.GetListOfCDFs());
		}

		[Fact]
		public void CommandsGoThroughTheGateToTheServer()
		{
			GMS_Gate gate = GMS_Gate.GetInstance();
			Assert.True(gate.bUsingSocket);

			CardInfo card = new CardInfo(new CardUniqueID(777, 0, 12));
			Assert.Equal(eCardOperationResult.Success, gate.AddNewCard(card, new CardholderInfo(), Soa, true));
			// The server already holds that card, so a second add is refused.
			Assert.Equal(eCardOperationResult.NonUniqueCardNo, gate.AddNewCard(card, new CardholderInfo(), Soa, true));

			RTU.RTU rtu = new RTU.RTU();
			RTU.PointID output = new RTU.PointID(3, ePointType.OutputPoint, 4);
			Assert.Equal(eRTUOperationResult.Success, rtu.SetOutput(output, 0, Soa));
			Assert.Equal(ePointState.On, rtu.GetOutputStatus(output, Soa));
			Assert.Equal(eRTUOperationResult.Success, rtu.IssueCommand(3, 0x21, new byte[] { 0x0A, 0xFF }, Soa));

			// Before SetMetrics the gate answers "***UNKNOWN***" and SiteOperationsManager answers
			// "undefined". Afterwards both return "Night", so the key "3/1" and SiteRef(3, 1) name
			// the same site.
			Assert.Equal("***UNKNOWN***", gate.GetMetrics("SiteMode", "3/1"));
			Assert.Equal("undefined", SiteOperationsManager.GetSiteMode(new SiteRef(3, 1)));
			Assert.True(gate.SetMetrics("SiteMode", "3/1", "Night"));
			Assert.Equal("Night", gate.GetMetrics("SiteMode", "3/1"));
			Assert.Equal("Night", SiteOperationsManager.GetSiteMode(new SiteRef(3, 1)));
		}

		/// <summary>A command whose final file name in the share's command folder is taken by a folder.</summary>
		private sealed class BlockedCommand : WebToGms_NoActionEventCmd
		{
			public BlockedCommand() : base(7, "1", 5)
			{
				// m_timestamp is set by the base constructor, which runs before this body, so the
				// directory carries this command's own timestamp.
				Directory.CreateDirectory(Path.Combine(Share.PathOf("WEB_INTERFACE", "Web2GMS"), "Web2GmsCmd_7_" + m_timestamp + ".xml"));
			}
		}

		[Fact]
		public void ACommandFileThatCannotBeMovedIntoPlaceFailsInsteadOfRetryingForever()
		{
			// Running on the thread pool bounds the wait: WaitAny returns 0 only if the task ends
			// within 30 seconds, and its AggregateException must wrap an IOException.
			Task write = Task.Run(() => new BlockedCommand().WriteToFile());
			Assert.Equal(0, Task.WaitAny(new Task[] { write }, 30000));
			Assert.IsAssignableFrom<IOException>(write.Exception.InnerException);
		}

		[Fact]
		public void CommandsFailAsCommsFailuresWhileNoServerIsActive()
		{
			GMS_Gate gate = GMS_Gate.GetInstance();
			// With no provider there is no active server to address, and each command returns its
			// comms-failure code. The finally block restores the share before the next step needs
			// it.
			API_AppServices.SetGmsEnvironmentInfoProvider(null);
			try
			{
				Assert.Equal(eRTUOperationResult.RTUOperationFailedModemFailure, gate.ResetInput(new RTU.PointID(3, ePointType.InputPoint, 1), Soa));
				Assert.Equal(eCardOperationResult.CardOperationDBCommsfailure, gate.DeleteCard(new CardInfo(new CardUniqueID(1, 0, 1)), Soa));
			}
			finally
			{
				API_AppServices.SetGmsEnvironmentInfoProvider(Share);
			}

			// The server is known but stopped: no reply comes.
			Share.Server.Stop();
			try
			{
				Assert.Equal(eRTUOperationResult.RTUOperationFailedModemFailure, gate.SetOutput(new RTU.PointID(3, ePointType.OutputPoint, 4), 0, Soa));
				Assert.Equal(eCardOperationResult.CardOperationDBCommsfailure, gate.DeleteCard(new CardInfo(new CardUniqueID(1, 0, 1)), Soa));
			}
			finally
			{
				Share.Server.Start();
			}
		}
	}
}
