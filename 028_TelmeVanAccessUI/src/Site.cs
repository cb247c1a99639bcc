using System;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Common;
using TelmeVan.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using TelmeVan.Extensions;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;

namespace TelmeVan.AccessUI
{
    /// <summary>Site is a collection of one or many channels - thought of as individual communication ports on your PC</summary>
    public class Site : AccessBO
    {
        #region constructors
        /// <summary>
        /// Builds the site from an existing tree node; only the site row and base record are read,
        /// and no channel collection is created here.
        /// </summary>
        public Site(LinkNode linkNode) : base(linkNode)
        {
            SiteId = linkNode.Id;
            Read();
        }

        /// <summary>Site (when an int and a parent are included)</summary>
        /// <param name="dbId">Unique database identification number of the site</param>
        /// <param name="parent">Access object which is the parent of this site</param>
        public Site(int dbId, object parent)
            : base(dbId, parent)
        {
            // The id must be set before ReadCreateIfAbsent, which works from SiteId.
            SiteId = dbId;
            ReadCreateIfAbsent();
            // Runs after the record exists, so the channel collection is attached to a site that
            // is already loaded.
            ChildrenInit();
        }

        /// <summary>Site (when 2 int params are included)</summary>
        /// <param name="dbId">Unique database identification number of the site</param>
        /// <param name="dummyParam">int-val args need to be unique from only 2 int-val args constructor</param>
        /// <param name="parent">Access object which is the parent of this site</param>
        public Site(int dbId, int dummyParam, object parent)
            : base(dbId, parent)
        {
            // Calls base.Read only, so CheckInRequired stays false and AccessDeactivationHours
            // stays 18 instead of the stored values.
            SiteId = dbId;
            base.Read();
        }
        #endregion constructors

        #region properties
        /// <summary>
        /// Gets the DB id
        /// </summary>
        public int SiteId { get; private set; }

        public bool CheckInRequired
        {
            get;
            set;
        }

        /// <summary>
        /// 18 stays in effect whenever Read finds no site row or only the base record is read.
        /// </summary>
        public short AccessDeactivationHours { get; set; } = 18;

        /// <summary>
        /// Sites that have at least one reader with a Reader_Cfg_ID of 10, 11 or 12 get 74 instead
        /// of 78, which is 78 with the bit worth 4 cleared.
        /// </summary>
        public override int MenuMask
        {
            get
            {
                using (var db = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // ToList ends the SQL query, so the join with AccessControlReaders runs in
                    // memory over every reader row. The cast to Int16? makes the SCP key match the
                    // nullable reader key.
                    var hasEngageDevice = db.SCPs
                        .Where(s => s.SITE_ID == SiteId)
                        .ToList()
                        .Join(
                        db.AccessControlReaders,
                        scp => (Int16?)scp.SCP_ID,
                        acr => acr.SCP_ID,
                        (scp, acr) => new { scp, acr })
                        .Any(s => s.acr.Reader_Cfg_ID > 9 && s.acr.Reader_Cfg_ID < 13);

                    // The bounds are exclusive, so only configuration ids 10 through 12 count.
                    if (hasEngageDevice)
                    {
                        return 74;
                    }
                }

                return 78;
            }
        }

        public ChannelCollection SiteChannels
        {
            get { return LinkNodeManager.GetCollectionFromChildren<ChannelCollection>(_linkNode); }
        }
        #endregion properties

        #region public or protected virtual methods
        /// <summary>
        /// ChildrenInit.  Initializes all child access business objects
        /// </summary>
        private void ChildrenInit()
        {
            new ChannelCollection(this);
        }

        private const string GeneratedNamePattern = "{0}{1}{2}{3}";
        private const string ChildNameConstant = "(ID: ";

        [System.ComponentModel.Localizable(false)] //NOTE: Server-level exception
        public override void Create()
        {
            try
            {
                using (var db = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The site row is written before the base record and link, so a failure here
                    // leaves neither of them behind.
                    db.ID_SiteCreate(SiteId, CheckInRequired, AccessDeactivationHours);
                }

				// With a ChildName of "Site" and SiteId 5 this gives "Site(ID: 5)".
				Name = String.Format(GeneratedNamePattern, ((AccessBOCollection)Parent).ChildName, ChildNameConstant, SiteId, ")");

                base.Description = Constant.Description + Name;

                // Create the base object after we create this object
                base.Create();

                // After the base record is created add the link
                base.AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Devices, true);
            }
            #region catch
            catch (CreateDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                // Other exceptions are wrapped as CreateDataException. If the handler returns
                // false, the error is swallowed and the caller carries on as if the create
                // succeeded.
                ex.WriteToTrace();
                CreateDataException newEx = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch 
        }

        public sealed override void Read()
        {
            try
            {
                using (var db = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var result = db.ID_SiteRead(SiteId).FirstOrDefault();
                    // With no site row, the properties keep their current values and base.Read is
                    // skipped as well.
                    if (result != null)
                    {
                        CheckInRequired = result.CheckInRequired;
                        AccessDeactivationHours = result.AccessDeactivationHours;

                        base.Read();
                    }
                }
            }
            #region catch
            catch (ReadDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                ReadDataException newEx = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch
        }

        public override void Update()
        {
            try
            {
                using (var db = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The site row is saved before the base record, so the base update only runs
                    // once the site values are stored.
                    db.ID_SiteUpdate(SiteId, CheckInRequired, AccessDeactivationHours);
                }

                base.Update();
            }
            #region catch
            catch (UpdateDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                UpdateDataException newEx = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch
        }

        public override void Delete()
        {
            try
            {
                using (var db = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The site row goes first. The cached settings and the channel collection are
                    // removed only if both deletes succeed.
                    db.ID_SiteDelete(SiteId);
                }

                // delete the base object after we delete this object
                base.Delete();

                // Remove the cached Alarm Ack Menu-setting values for deleted Site
                State.RemoveItemFromHashtableKey("AlarmAckSiteSettings", SiteId);

                // Remove the cached Site-settings values for deleted Site
                State.RemoveItemFromHashtableKey("SiteSettings", SiteId);

                // A site built without a tree node has no channel collection to delete.
                if (_linkNode != null)
                {
                    var channels = LinkNodeManager.GetCollectionFromChildren<ChannelCollection>(_linkNode);
                    if (channels != null)
                        channels.Delete();
                }
            }
            #region catch
            catch (DeleteDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                DeleteDataException newEx = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);
                if (AppContext.One.ExHandler.Handle(newEx)) throw newEx;
            }
            #endregion catch 
        }

        /// <summary>
        /// Properties dialog
        /// </summary>
        /// <returns>PropertiesBase.  Use it to retrieve any winform control property values</returns>
        public override PropertiesBase GetPropertiesDialog()
        {
            return new SiteProperties(this);
        }

        /// <summary>
        /// Shows the delete dialog. If the site has related items, they are
        /// listed for confirmation; otherwise the base method is called.
        /// </summary>
        /// <returns></returns>
        public override DeleteDialogResult DeleteDialog()
        {
            var result = new DeleteDialogResult();
            DeleteDataException exception;

            try
            {
                using (var dialog = new ComponentSingleDeletionForm(this))
                {
                    // The confirmation form is shown only when related items exist. Delete runs
                    // only if the user confirms with OK, and any other result is returned without
                    // deleting.
                    if (dialog.RelatedItemsView.Rows.Count > 0)
                    {
                        dialog.ShowDialog();
                        result = dialog.DeleteDialogResult;

                        if (result.Result == DialogResult.OK)
                            Delete();
                    }
                    else
                    {
                        // With nothing related, the base dialog handles both the confirmation and
                        // the delete.
                        result = base.DeleteDialog();
                    }
                }
            }
            #region catch
            catch (IDDataException ex) { if (AppContext.One.ExHandler.Handle(ex)) throw; }
            catch (Exception ex)
            {
                // Exceptions other than IDDataException are wrapped. If the handler swallows them,
                // the default result is returned.
                exception = new DeleteDataException(@"Failed to delete the database records.", ex);
                if (AppContext.One.ExHandler.Handle(exception)) throw exception;
            }
            #endregion catch

            return result;
        }
        #endregion public or protected virtual methods

    }
}
