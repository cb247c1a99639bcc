/*
 * Holds the channels of one site and drives their tree menu, add, refresh and delete behaviour.
 * Both constructors fix SiteId before reading, because ReadCollectionObjects filters the
 * ID_ChannelRead stored procedure by that site. MenuMask combines the channel count, MaxIndex and
 * a database lookup of SCPs on the site with reader configurations 10 to 12. It uses these to hide
 * Edit, Add and Delete. AddChild needs both a free Mercury index and a free database ID.
 * DeleteDialog shows related items before deleting children, or falls back to the base dialog.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.AdminToolbar.AccessTreeControl;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Data.SqlClient;
using System.Windows.Forms;
using TelmeVan.Premisys;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    public sealed class ChannelCollection : AccessBOCollection
    {
        #region -- Constructors

        public ChannelCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
            // SiteId must be set before Read, since ReadCollectionObjects passes it as @SITE_ID.
            SiteId = nodeCurrent.Parent.Id;
            Read();
        }

        /// <summary>
        /// Constructor for a collection of channels belonging to a Site.
        /// </summary>
        /// <param name="parent"></param>
        public ChannelCollection(object parent) : base(((Site)parent).SiteId, parent, "Channels")
        {
            // parent must be a Site; any other type makes the cast in the base call or here throw
            // InvalidCastException.
            SiteId = ((Site)parent).SiteId;
            /* refresh if none in collection*/
            ReadCreateIfAbsent();
        }
        #endregion

        #region -- Properties --

        public override int MenuMask
        {
            get
            {
                int mask = 0;

                // Rename is hidden in every case; the other flags are OR-ed in below.
                mask = (int)ObjectVisibility.HideFromRename;

                // Counts channels that have at least one Ralvaria-type SCP. Channels with null
                // ChannelScps are not counted.
                int tlaEncounters = this.ToList()
                    .Cast<Channel>()
                    .Count(s => s.ChannelScps != null && s.ChannelScps.Cast<SCP>().Any(t => t.SCPType == (short)SCPType.Ralvaria));

                // Ralvaria channels are excluded from the count compared with MaxIndex. For
                // example, 3 channels with 1 Ralvaria and MaxIndex 4 gives 2 < 4, so Edit is
                // hidden.
                if (Count - tlaEncounters < MaxIndex)
                {
                    mask |= (int) ObjectVisibility.HideFromEdit;
                }

                // Once a channel exists, Add is hidden and Delete is hidden too, unless the
                // Ralvaria check below returns early.
                if (Count > 0)
                {
                    mask |= (int) ObjectVisibility.HideFromAdd;

                    if (tlaEncounters > 0)
                    {
                        using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                        {
                            // The reader configuration filter runs in memory after ToList, over
                            // SCPs of this site joined to their access control readers; only IDs
                            // 10, 11 and 12 pass.
                            var ralvariaControllers = (from scp in db.SCPs
                                where scp.SITE_ID == SiteId
                                join acr in db.AccessControlReaders on scp.SCP_ID equals acr.SCP_ID
                                select new { scp, acr }).ToList().Where(s => s.acr.Reader_Cfg_ID > 9 && s.acr.Reader_Cfg_ID < 13).ToList();
                            var isAnyWithRalvariaController = this.ToList()
                                .Cast<Channel>()
                                .Any(s => ralvariaControllers.Any(t => t.scp.Channel_ID == s.ChannelId));

                            // Returning here skips HideFromDelete. For example, 2 channels where
                            // one has a Ralvaria SCP with a reader of configuration 11 gives
                            // HideFromRename, HideFromAdd, plus HideFromEdit when 2 - 1 <
                            // MaxIndex.
                            if (isAnyWithRalvariaController)
                            {
                                return mask;
                            }
                        }
                    }

                    // Reached when channels exist but none matched the Ralvaria controller check,
                    // or none had a Ralvaria SCP at all.
                    mask |= (int) ObjectVisibility.HideFromDelete;
                }

                return mask;
            }
        }

        public int SiteId { get; private set; }

        public Channel this[int index]
        {
            get { return (Channel) this.List[index]; }
            set { this.List[index] = value; }
        }
        #endregion

        #region -- Public methods --

        public override bool IsRefreshNeededForAddChild()
        {
            // The parent tree node's business object is created lazily so it can be cast to Site
            // below.
            if (this._linkNode.Parent.AccessObjectLink == null)
            {
                this._linkNode.Parent.AccessObjectLink = LinkNodeManager.CreateAccessObject(this._linkNode.Parent);
            }
            Site site = (Site)this._linkNode.Parent.AccessObjectLink;
            // Refresh is skipped only when the site's DataChanged equals 3 and the site itself
            // reports no refresh needed.
            bool isRefreshNeeded = site.DataChanged != 3 || site.IsRefreshNeededForAddChild();

            return isRefreshNeeded;
        }

        public override object AddChild()
        {
            Channel channel = null;

            try
            {
                // Both lookups must succeed: a -1 from either leaves channel null and adds
                // nothing.
                int mercIndex = this.FindNextMercuryIndex();
                if (mercIndex != -1)
                {
                    int index = FindNextDatabaseID("Channel", "Channel_ID");
                    if (index != -1)
                    {
                        channel = new Channel(index, this);
                        this.Add(channel);
                    }
                }
            }
            catch (IDDataException e5)
            {
                if (AppContext.One.ExHandler.Handle(e5))
                {
                    throw;
                }
            }
            catch (Exception e6)
            {
                e6.WriteToTrace();
                IDDataException e7 = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, e6);
                if (AppContext.One.ExHandler.Handle(e7))
                {
                    throw e7;
                }
            }

            return channel;
        }
        #endregion

        #region -- Protected methods --

        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            SqlCommand cmdChannelRead = new SqlCommand("ID_ChannelRead", connection);
            cmdChannelRead.CommandType = System.Data.CommandType.StoredProcedure;

            SqlParameter param = new SqlParameter("@Channel_ID", System.Data.SqlDbType.SmallInt);
            param.SetInt(-1);
            cmdChannelRead.Parameters.Add(param);

            // Restricts the read to channels of this collection's site.
            param = new SqlParameter("@SITE_ID", System.Data.SqlDbType.SmallInt);
            param.SetInt(this.SiteId);
            cmdChannelRead.Parameters.Add(param);

            // Each row becomes one Channel owned by this collection; ModemName and ComputerName
            // are taken with ToString.
            using (SqlDataReader dr = cmdChannelRead.ExecuteReader())
            {
                while (dr.Read())
                {
                    Add(new Channel(
                            dr["Channel_ID"].GetInt(),
                            dr["SITE_ID"].GetInt(),
                            dr["CommType_ID"].GetInt(),
                            dr["RTSMode_ID"].GetInt(),
                            dr["BaudRate_ID"].GetInt(),
                            dr["PortNumber"].GetInt(),
                            dr["SCPReplyTimeout"].GetInt(),
                            dr["TCPRetryConnectInterval"].GetInt(),
                            dr["ModemName"].ToString(),
                            dr["ComputerName"].ToString(),
                            SqlParamHelper.GetBool(dr["IsRedundant"], false),
                            this
                    ));
                }
            }
        }

        /// <summary>
        /// Delete this object and its children.
        /// </summary>
        /// <returns></returns>
        public override DeleteDialogResult DeleteDialog()
        {
            DeleteDialogResult result = new DeleteDialogResult();

            try
            {
                // The form is disposed after use; its RelatedItemsView decides which path runs.
                using (ComponentCollectionDeletionForm DeleteItemsForm = new ComponentCollectionDeletionForm(this))
                {
                    if (DeleteItemsForm.RelatedItemsView.Rows.Count > 0)
                    {
                        DeleteItemsForm.ShowDialog();

                        result = DeleteItemsForm.DeleteDialogResult;
                        // Children are deleted only when the user confirms with OK; any other
                        // result is returned without deleting.
                        if (result.Result == DialogResult.OK)
                            DeleteChildren();
                    }
                    else
                    {
                        // Without related items the base class's own delete dialog handles the
                        // deletion.
                        result = base.DeleteDialog();
                    }
                }
            }
            catch (DeleteDataException e) // the fact that you're in this catch block is expected
            {
                // Expected delete failures go to the handler and are rethrown only when it returns
                // true.
                if (AppContext.One.ExHandler.Handle(e))
                {
                    throw;
                }
            }
            catch (Exception e3) // trap all other exceptions; unlikely to get to here  
            {
                // Other exceptions are wrapped with this type's name and thrown only if the
                // handler returns true.
                DeleteDataException e4 = new DeleteDataException(e3, Constant.ExceptionFailAccessBoDelete, GetType().Name);
                if (AppContext.One.ExHandler.Handle(e4))
                {
                    throw e4;
                }
            }

            // If an exception was swallowed, this is the default DeleteDialogResult created at the
            // start, or the one taken from the form.
            return result;
        }
        #endregion
    }
}
