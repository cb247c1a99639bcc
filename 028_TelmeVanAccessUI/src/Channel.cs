/*
 * Stores, reads and deletes one communication channel through stored procedures and keeps its
 * name, description and tree node in step. Each constructor fills the fields its own way: from a
 * tree node by reading, from a ChannelCollection parent with create-if-absent, by id unless it is
 * -1, or from values a collection already read. Create, Update and Delete first run the channel
 * procedure through Execute, then run the base-class work only for a non-redundant channel, so a
 * redundant channel gets a row but no name, description or tree link. Every failure becomes the
 * matching data exception, and the application's handler decides whether it is rethrown.
 */
using System;
using System.Globalization;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// A communication channel of a site: how its controllers are reached (serial port, modem or
    /// TCP, from which computer), and the controllers on it. A redundant channel is the second
    /// path of one controller and stands outside the tree.
    /// </summary>
    public class Channel : AccessBO
    {
        /// <summary>
        /// Is false only between Create and the next GetPropertiesDialog, which hands the value to
        /// the dialog and sets it back to true. Only the first dialog after a create opens in
        /// create mode.
        /// </summary>
        private bool _isEditMode = true;

        public Channel(LinkNode linkNode) : base(linkNode)
        {
            ChannelId = linkNode.Id;
            // Fills SiteId, the connection fields and IsRedundant from the row for the node's id.
            Read();
        }

        /// <summary>A new channel added to a site's channels, with its controllers.</summary>
        public Channel(int channelId, object parent) : base(channelId, parent)
        {
            ChannelId = channelId;
            // The parent must be a ChannelCollection, or this cast throws. The new channel takes
            // its site from that collection.
            SiteId = ((ChannelCollection)parent).SiteId;
            ReadCreateIfAbsent();
            new SCPCollection(this);
        }

        /// <summary>A channel of a site read by its id; -1 stands for none.</summary>
        public Channel(int channelId, int siteId, bool isRedundant, object parent) : base(channelId, parent)
        {
            ChannelId = channelId;
            SiteId = siteId;
            IsRedundant = isRedundant;
            // With -1 nothing is read. The ints stay 0, ModemName and ComputerName stay empty, and
            // PortNumber stays null.
            if (channelId != -1)
                Read();
        }

        /// <summary>A channel from a row its collection has read.</summary>
        public Channel(int channelId, int siteId, int commTypeId, int rtsModeId, int baudRateId, int portNumber, int scpReplyTimeout,
            int tcpRetryConnectInterval, string modemName, string computerName, bool isRedundant, object parent)
            : base(channelId, parent)
        {
            ChannelId = channelId;
            SiteId = siteId;
            CommTypeId = commTypeId;
            RtsModeId = rtsModeId;
            BaudRateId = baudRateId;
            // Numbers are kept as invariant-culture text for the dialog, so port 3001 becomes
            // "3001". Execute parses the text back with IntOrNull.
            PortNumber = portNumber.ToString(CultureInfo.InvariantCulture);
            ScpReplyTimeout = scpReplyTimeout.ToString(CultureInfo.InvariantCulture);
            TcpRetryConnectInterval = tcpRetryConnectInterval.ToString(CultureInfo.InvariantCulture);
            ModemName = modemName;
            ComputerName = computerName;
            IsRedundant = isRedundant;
            // The channel fields already came from the arguments, so only the base-class read is
            // run.
            base.Read();
        }

        /// <summary>The number in the text, or a database null for an empty or non-numeric text.</summary>
        private static object IntOrNull(string text)
        {
            // NumberStyles.Integer allows surrounding spaces and a sign. "3001" and " 12 " give
            // 3001 and 12. Null, "", "12.5" and anything past the int range give DBNull.
            return int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out int value) ? (object)value : DBNull.Value;
        }

        public int ChannelId { get; set; }
        public int SiteId { get; set; }
        public int CommTypeId { get; set; }
        public int RtsModeId { get; set; }
        public int BaudRateId { get; set; }
        /// <summary>The port, reply timeout and reconnect interval as the properties dialog edits them (text of a number).</summary>
        public string PortNumber { get; set; }
        public string ScpReplyTimeout { get; set; }
        public string TcpRetryConnectInterval { get; set; }
        public string ModemName { get; set; } = string.Empty;
        public string ComputerName { get; set; } = string.Empty;
        public bool IsRedundant { get; set; }

        /// <summary>The controllers on the channel.</summary>
        public SCPCollection ChannelScps
        {
            // The controllers come from the children of this channel's link node, not from a
            // field.
            get { return LinkNodeManager.GetCollectionFromChildren<SCPCollection>(_linkNode); }
        }

        [System.ComponentModel.Localizable(false)]
        public override void Create()
        {
            try
            {
                // Cleared before the procedure runs, so the dialog opened after Create is in
                // create mode.
                _isEditMode = false;
                Execute("ID_ChannelCreate", true);
                if (!IsRedundant)
                {
                    // With a ChildName of "Channel" and an id of 3, the name becomes "Channel(ID:
                    // 3)". The description is Constant.Description followed by that name.
                    Name = ((AccessBOCollection)Parent).ChildName + "(ID: " + ChannelId + ")";
                    Description = Constant.Description + Name;
                    base.Create();
                    // Links the new channel under its collection's hardware-tree node. Redundant
                    // channels skip this and stay outside the tree.
                    AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Hardware, true);
                }
            }
            catch (CreateDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                // Any other failure is traced and wrapped with the type name. When the handler
                // returns false, Create returns normally with the failure absorbed.
                ex.WriteToTrace();
                var newEx = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
        }

        public override void Read()
        {
            try
            {
                using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var command = new SqlCommand("ID_ChannelRead", connection) { CommandType = CommandType.StoredProcedure };
                    var param = new SqlParameter("@Channel_ID", SqlDbType.SmallInt);
                    param.SetInt(ChannelId);
                    command.Parameters.Add(param);
                    param = new SqlParameter("@SITE_ID", SqlDbType.SmallInt);
                    // The site is sent as -1; the real SiteId comes back from the row.
                    param.SetInt(-1);
                    command.Parameters.Add(param);
                    connection.Open();
                    using (var dr = command.ExecuteReader())
                    {
                        // When no row comes back, every field keeps its value and no error is
                        // raised.
                        if (dr.Read())
                        {
                            SiteId = dr["SITE_ID"].GetInt();
                            CommTypeId = dr["CommType_ID"].GetInt();
                            RtsModeId = dr["RTSMode_ID"].GetInt();
                            BaudRateId = dr["BaudRate_ID"].GetInt();
                            // Convert.ToString turns a database null into "", and IntOrNull turns
                            // that "" back into DBNull when the channel is saved.
                            PortNumber = Convert.ToString(dr["PortNumber"], CultureInfo.InvariantCulture);
                            ScpReplyTimeout = Convert.ToString(dr["SCPReplyTimeout"], CultureInfo.InvariantCulture);
                            TcpRetryConnectInterval = Convert.ToString(dr["TCPRetryConnectInterval"], CultureInfo.InvariantCulture);
                            ModemName = dr["ModemName"].ToString();
                            ComputerName = dr["ComputerName"].ToString();
                            // IsRedundant is read before it decides whether the base-class read
                            // runs.
                            IsRedundant = SqlParamHelper.GetBool(dr["IsRedundant"], false);
                            if (!IsRedundant)
                                base.Read();
                        }
                    }
                }
            }
            catch (ReadDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var newEx = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
        }

        public override void Update()
        {
            try
            {
                // The channel row is written before the base-class update.
                Execute("ID_ChannelUpdate", true);
                if (!IsRedundant)
                    base.Update();
            }
            catch (UpdateDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var newEx = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
        }

        public override void Delete()
        {
            try
            {
                // Deleting sends only @Channel_ID.
                Execute("ID_ChannelDelete", false);
                if (!IsRedundant)
                    base.Delete();
            }
            catch (DeleteDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var newEx = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
        }

        /// <summary>
        /// Create and Update pass withValues true and send every field. Delete passes false and
        /// sends only the id. Each call opens and disposes its own connection.
        /// </summary>
        private void Execute(string procedure, bool withValues)
        {
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                var command = new SqlCommand(procedure, connection) { CommandType = CommandType.StoredProcedure };
                var param = new SqlParameter("@Channel_ID", SqlDbType.SmallInt);
                param.SetInt(ChannelId);
                command.Parameters.Add(param);
                if (withValues)
                {
                    // The ids go into smallint parameters, so they must fit in -32768..32767.
                    command.Parameters.Add(new SqlParameter("@SITE_ID", SqlDbType.SmallInt) { Value = SiteId });
                    command.Parameters.Add(new SqlParameter("@CommType_ID", SqlDbType.SmallInt) { Value = CommTypeId });
                    command.Parameters.Add(new SqlParameter("@RTSMode_ID", SqlDbType.SmallInt) { Value = RtsModeId });
                    command.Parameters.Add(new SqlParameter("@BaudRate_ID", SqlDbType.SmallInt) { Value = BaudRateId });
                    command.Parameters.Add(new SqlParameter("@PortNumber", SqlDbType.Int) { Value = IntOrNull(PortNumber) });
                    command.Parameters.Add(new SqlParameter("@SCPReplyTimeout", SqlDbType.Int) { Value = IntOrNull(ScpReplyTimeout) });
                    command.Parameters.Add(new SqlParameter("@TCPRetryConnectInterval", SqlDbType.Int) { Value = IntOrNull(TcpRetryConnectInterval) });
                    // A null name is sent as DBNull, while an empty name is sent as an empty
                    // string.
                    command.Parameters.Add(new SqlParameter("@ModemName", SqlDbType.NVarChar, 255) { Value = (object)ModemName ?? DBNull.Value });
                    command.Parameters.Add(new SqlParameter("@ComputerName", SqlDbType.NVarChar, 255) { Value = (object)ComputerName ?? DBNull.Value });
                    command.Parameters.Add(new SqlParameter("@IsRedundant", SqlDbType.Bit) { Value = IsRedundant });
                }
                connection.Open();
                command.ExecuteNonQuery();
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog gets the current mode before the flag is restored for later dialogs.
            var dialog = new ChannelProperties(this, _isEditMode);
            _isEditMode = true;
            return dialog;
        }
    }
}
