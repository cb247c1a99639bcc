/*
 * Holds a DataSet with one table, UserInfo, which has four string columns. Both constructors set
 * the UserInfo property: the plain constructor creates the table and adds it, and the
 * deserialization constructor finds the restored table by its name.
 */
using System;
using System.Data;

namespace TelmeVan.Licensing
{
    /// <summary>The users logged on to the licensing service: one UserInfo row each.</summary>
    [Serializable]
    public class LoggedOnUserData : DataSet
    {
        public LoggedOnUserData()
        {
            UserInfo = new UserInfoDataTable();
            Tables.Add(UserInfo);
        }

        /// <summary>
        /// DataSet writes its own serialized form, so the UserInfo property is not restored; it is
        /// looked up again by the table name the table constructor gives.
        /// </summary>
        protected LoggedOnUserData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            UserInfo = (UserInfoDataTable)Tables["UserInfo"];
        }

        public UserInfoDataTable UserInfo { get; private set; }

        [Serializable]
        public class UserInfoDataTable : DataTable
        {
            public UserInfoDataTable() : base("UserInfo")
            {
                Columns.Add("UserName", typeof(string));
                Columns.Add("MachineName", typeof(string));
                Columns.Add("LogonTime", typeof(string));
                Columns.Add("PreviousLogonTimes", typeof(string));
            }

            protected UserInfoDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
                : base(info, context) { }

            public DataRow AddUserInfoRow(string userName, string machineName, string logonTime, string previousLogonTimes)
            {
                // The values go into the columns in order: UserName, MachineName, LogonTime and
                // PreviousLogonTimes. The new row is returned.
                return Rows.Add(userName, machineName, logonTime, previousLogonTimes);
            }
        }
    }
}
