// Stand-in for VelocityAdapter.VelocityServer of the outside Velocity client SDK: the connection to
// the Velocity server, which queues transactions and commands the door controllers. That server is
// not rebuilt; this plain stand-in holds the connection settings that the caller gives it, numbers
// transactions and hands out controller and command-set objects, so the door-group code can run.
using System.Collections;
using VelocityAdapter.CommandSets;
using VelocityAdapter.Controllers;

namespace VelocityAdapter
{
    public class VelocityServer
    {
        private int _LastTransactionID;

        /// <summary>Version of the connected server, shared by the process.</summary>
        public static VelocityVersion _Version;

        public bool IsConnected { get; set; }
        public bool UseApplicationRole { get; set; }
        public int OperatorID { get; set; }
        public int WorkstationID { get; set; }
        public string ServerName { get; set; }
        public string SQLServer { get; set; }
        public string Database { get; set; }

        public VelocityVersion Version
        {
            get { return _Version; }
            set { _Version = value; }
        }

        public int BeginTransaction()
        {
            return ++_LastTransactionID;
        }

        /// <summary>The server would send the controllers' command sets; the stand-in sends nothing.</summary>
        public void EndTransaction(int iTransactionID, ArrayList controllers)
        {
        }

        public void EndTransactionEx(int iTransactionID, int iStatus)
        {
        }

        /// <summary>The server would tell the other clients of the change; the stand-in has none.</summary>
        public void SendMessage(string sAction, string sObjectType, string sObjectID, string sObjectName, int iMessageCode)
        {
        }

        public IController GetControllerById(int iControllerID)
        {
            return new Controller(iControllerID);
        }

        public ICommandSet GetCommandSet()
        {
            return new CommandSet();
        }
    }
}
