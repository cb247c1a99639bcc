/*
 * Holds one photo recall configuration: its layout, a cardholder filter, and three child lists
 * (additional info columns, reader hardware filters and transaction types), stored in
 * PhotoRecallConfigs and its three child tables. Constructors first seed defaults through
 * InitializeValues and then load the stored row, so defaults stay in place when no row matches.
 * Create inserts the row with its children, Update deletes and re-adds the children, and Delete
 * removes the children and then the parent. Each database method opens its own PremisysDataContext
 * and sends failures to the application exception handler, wrapping unknown ones in the matching
 * data exception type.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Exceptions;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    [Serializable()]
    public class PhotoRecallConfiguration : AccessBO
    {
        public short ID { get; set; }
        public int Layout { get; set; }
        public string CardholderFilter { get; set; }
        public List<PhotoRecallAdditionalInfo> AdditionalInformation { get; set; }
        public List<PhotoRecallHardwareFilter> HardwareFilter { get; set; }
        public List<PhotoRecallTransType> TransactionTypesFilter { get; set; }

        /// <summary>
        /// Builds a new list of ACR_ID values on every call, so editing the returned list does not
        /// change HardwareFilter.
        /// </summary>
        public List<short> AccessControlReaderIDs
        {
            get
            {
                var result = new List<short>();
                foreach (var ACR in HardwareFilter)
                {
                    result.Add(ACR.ACR_ID);
                }
                return result;
            }
        }

        /// <summary>
        /// Builds a new list of TransactionType_ID values on every call; the result is a copy
        /// detached from TransactionTypesFilter.
        /// </summary>
        public List<short> TransactionTypeIDs
        {
            get
            {
                var result = new List<short>();
                foreach (var Transaction in TransactionTypesFilter)
                {
                    result.Add(Transaction.TransactionType_ID);
                }
                return result;
            }
        }

        /// <summary>
        /// Starts true; Create sets it to false, and GetPropertiesDialog passes it on and then sets
        /// it back to true. So only the first dialog after a Create is opened in non-edit mode.
        /// </summary>
        private bool isEditMode = true;

        public PhotoRecallConfiguration(LinkNode linkNode) : base(linkNode)
        {
            InitializeValues(linkNode.Id);
            Read();
        }

        /// <summary>
        /// Modified_TimeStamp is set to a sentinel before Read. It can change only through
        /// base.Read, which runs only when a matching row exists. If the sentinel survives, ID
        /// becomes -1, so callers can tell no row was found.
        /// </summary>
        public PhotoRecallConfiguration(short nPhotoRecallConfigID)
            : base(nPhotoRecallConfigID, null)
        {
            InitializeValues(nPhotoRecallConfigID);

            Modified_TimeStamp = Constant.DefaultStartTimeDateTime;

            Read();

            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
            {
                ID = -1;
            }
        }

        public PhotoRecallConfiguration(short nPhotoRecallConfigID, object parent)
            : base(nPhotoRecallConfigID, parent)
        {
            InitializeValues(nPhotoRecallConfigID);
            // Defaults are seeded before ReadCreateIfAbsent, so they are the values in place when
            // that call runs.
            ReadCreateIfAbsent();
        }

        public override int ControlMenuMask
        {
            get
            {
                // Non-zero, so the ControlMenuMask check in ActionsDialog always passes.
                return 1;
            }
        }

        public override void Create()
        {
            try
            {
                // Cleared before any database work, so even a failed Create leaves the next
                // properties dialog in non-edit mode.
                isEditMode = false;

                using (var photoRecallTable = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var newPhotoRecall = BuildObjectFromValues();
                    photoRecallTable.PhotoRecallConfigs.InsertOnSubmit(newPhotoRecall);
                    // The row and its child rows are committed here, before base.Create runs. A
                    // failure in the later steps does not undo this insert.
                    photoRecallTable.SubmitChanges();
                }

                // Parent must be an AccessBOCollection; any other type throws
                // InvalidCastException, which the general catch wraps in a CreateDataException.
                // With a ChildName of X and ID 4, Name becomes "X (ID: 4)".
                String parentName = ((AccessBOCollection)Parent).ChildName;

                Name = parentName + " (ID: " + ID + ")";
                Description = Constant.Description + parentName;

                base.Create();
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.PhotoRecall, false);
            }
            catch (CreateDataException dataException) // filter Data exceptions
            {
                // Handle data exception.
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw; // exit or rethrow
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                CreateDataException exception = new CreateDataException(e, Constant.ExceptionFailAccessBoCreate, new object[] { this.GetType().Name });
                if (AppContext.One.ExHandler.Handle(exception))
                    throw exception; // exit or rethrow
            }
        }

        public override void Read()
        {
            try
            {
                using (var photoRecallTable = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // When no row matches, nothing is changed and base.Read is skipped, so the
                    // values from InitializeValues remain.
                    var selectedPhotoRecalls = photoRecallTable.PhotoRecallConfigs.Where(pr => pr.PhotoRecallConfig_ID == ID);

                    if (selectedPhotoRecalls.Any())
                    {
                        var retrievedPhotoRecall = selectedPhotoRecalls.First();

                        ID = retrievedPhotoRecall.PhotoRecallConfig_ID;
                        Layout = retrievedPhotoRecall.Layout_ID;
                        // The stored cardholder filter ID is kept as a string; Create and Update
                        // both write 0 to that column instead of reading this property.
                        CardholderFilter = retrievedPhotoRecall.CardHolderFilter_ID.ToString();

                        // All three lists are replaced with new entity objects whose fields are
                        // copied, so they are not tied to this data context, which is disposed at
                        // the end of the using block.
                        AdditionalInformation = new List<PhotoRecallAdditionalInfo>();
                        HardwareFilter = new List<PhotoRecallHardwareFilter>();
                        TransactionTypesFilter = new List<PhotoRecallTransType>();

                        foreach (var Info in retrievedPhotoRecall.PhotoRecallAdditionalInfos)
                        {
                            AdditionalInformation.Add(new PhotoRecallAdditionalInfo
                            {
                                PhotoRecallConfig_ID = Info.PhotoRecallConfig_ID,
                                TableName = Info.TableName,
                                ColumnName = Info.ColumnName
                            });
                        }

                        foreach (var Filter in retrievedPhotoRecall.PhotoRecallHardwareFilters)
                        {
                            HardwareFilter.Add(new PhotoRecallHardwareFilter
                            {
                                ACR_ID = Filter.ACR_ID,
                                PhotoRecallConfig_ID = Filter.PhotoRecallConfig_ID
                            });
                        }

                        foreach (var Transaction in retrievedPhotoRecall.PhotoRecallTransTypes)
                        {
                            TransactionTypesFilter.Add(new PhotoRecallTransType
                            {
                                TransactionType_ID = Transaction.TransactionType_ID,
                                PhotoRecallConfig_ID = Transaction.PhotoRecallConfig_ID
                            });
                        }

                        // Called only when a row was found, which is what lets the ID constructor
                        // detect a missing row through Modified_TimeStamp.
                        base.Read();
                    }
                }
            }
            catch (ReadDataException dataException) // filter Data exceptions
            {
                // Handle data exception.
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw; // exit or rethrow
            }
            catch (Exception e)
            {
                // log exception
                e.WriteToTrace();
                ReadDataException exception = new ReadDataException(e, Constant.ExceptionFailAccessBoRead, new object[] { this.GetType().Name });
                if (AppContext.One.ExHandler.Handle(exception))
                    throw exception; // exit or rethrow
            }
        }

        public override void Update()
        {
            try
            {
                using (var photoRecallTable = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var retrievedPhotoRecalls = photoRecallTable.PhotoRecallConfigs.Where(pr => pr.PhotoRecallConfig_ID == ID);

                    if (retrievedPhotoRecalls.Any())
                    {
                        var retrievedPhotoRecall = retrievedPhotoRecalls.First();

                        // Existing child rows are removed first so rows with the same keys can be added again.
                        photoRecallTable.PhotoRecallHardwareFilters.DeleteAllOnSubmit(retrievedPhotoRecall.PhotoRecallHardwareFilters);
                        // Each DeleteAllOnSubmit takes the child set as loaded from this context,
                        // so every stored child row of this configuration is queued for removal.
                        photoRecallTable.PhotoRecallAdditionalInfos.DeleteAllOnSubmit(retrievedPhotoRecall.PhotoRecallAdditionalInfos);
                        photoRecallTable.PhotoRecallTransTypes.DeleteAllOnSubmit(retrievedPhotoRecall.PhotoRecallTransTypes);
                        // The first submit commits the deletes as their own write before any new
                        // child rows are sent.
                        photoRecallTable.SubmitChanges(System.Data.Linq.ConflictMode.FailOnFirstConflict);

                        retrievedPhotoRecall.Layout_ID = Layout;
                        // Resets the cardholder filter column to 0 on every update, whatever
                        // CardholderFilter holds.
                        retrievedPhotoRecall.CardHolderFilter_ID = 0;
                        // Entities added to a tracked parent's EntitySet are inserted on the next
                        // SubmitChanges, so the current lists become the new child rows.
                        retrievedPhotoRecall.PhotoRecallAdditionalInfos.AddRange(AdditionalInformation);
                        retrievedPhotoRecall.PhotoRecallHardwareFilters.AddRange(HardwareFilter);
                        retrievedPhotoRecall.PhotoRecallTransTypes.AddRange(TransactionTypesFilter);

                        photoRecallTable.SubmitChanges(System.Data.Linq.ConflictMode.FailOnFirstConflict);
                        // Runs only when the row exists; updating an unknown ID does nothing and
                        // reports no error.
                        base.Update();
                    }
                }
            }
            catch (UpdateDataException dataException) // filter Data exceptions
            {
                // Handle data exception.
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw; // exit or rethrow
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                UpdateDataException exception = new UpdateDataException(e, Constant.ExceptionFailAccessBoUpdate, new object[] { this.GetType().Name });
                if (AppContext.One.ExHandler.Handle(exception))
                    throw exception; // exit or rethrow
            }
        }

        public override void Delete()
        {
            try
            {
                using (var photoRecallTable = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var retrievedPhotoRecalls = photoRecallTable.PhotoRecallConfigs.Where(pr => pr.PhotoRecallConfig_ID == ID);

                    if (retrievedPhotoRecalls.Any())
                    {
                        var retrievedPhotoRecall = retrievedPhotoRecalls.First();

                        photoRecallTable.PhotoRecallHardwareFilters.DeleteAllOnSubmit(retrievedPhotoRecall.PhotoRecallHardwareFilters);
                        photoRecallTable.PhotoRecallAdditionalInfos.DeleteAllOnSubmit(retrievedPhotoRecall.PhotoRecallAdditionalInfos);
                        photoRecallTable.PhotoRecallTransTypes.DeleteAllOnSubmit(retrievedPhotoRecall.PhotoRecallTransTypes);
                        // Children are queued before the parent, and all removals go out in one
                        // SubmitChanges.
                        photoRecallTable.PhotoRecallConfigs.DeleteOnSubmit(retrievedPhotoRecall);

                        photoRecallTable.SubmitChanges();
                        // Runs only when the row was found, as in Update.
                        base.Delete();
                    }
                }
            }
            catch (IDDataException dataException) // filter Data exceptions
            {
                // Handle data exception.
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw; // exit or rethrow
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                DeleteDataException exception = new DeleteDataException(e, Constant.ExceptionFailAccessBoDelete, new object[] { this.GetType().Name });
                if (AppContext.One.ExHandler.Handle(exception))
                    throw exception; // exit or rethrow
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            var dialog = new PhotoRecallConfigDialog(this, isEditMode);
            isEditMode = true;

            return dialog;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new PhotoRecallActions(methods, this);
        }

        public override bool UserHasComponentPermission(TelmeVan.Common.Security.AccessPermissionType permissionType)
        {
            bool permission = true;

            permission &= TelmeVan.AccessUI.Security.SecurityPermissionHelper.UserHasComponentPermissionForPhotoRecall(_nodeId, permissionType);

            return permission;
        }

        public override DialogResult ActionsDialog(ImageList masterList, IMainFormAccessMethods methods)
        {
            // Always returns OK: the actions dialog is modeless (Show), so this method does not
            // wait for the user.
            DialogResult result = DialogResult.OK;

            try
            {
                if (ControlMenuMask != 0)
                {
                    ActionsBase dlg = GetActionsDialog(methods);
                    // A null actions dialog is skipped with no error.
                    if (dlg != null)
                    {
                        dlg.MasterImageList = masterList;
                        dlg.Show();
                    }
                }
            }
            catch (IDDataException dataException) // If thrown from data layer, it has been logged and should be handled by the presentation layer.
            {
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw; // exit or rethrow
            }
            catch (Exception e) // Presentation layer exceptions should be logged and handled here.
            {
                e.WriteToTrace();
                AccessUIException ex = new AccessUIException("Error occurred on Actions dialog for " + this.GetType().ToString(), e);
                if (AppContext.One.ExHandler.Handle(ex))
                    throw ex;
            }

            return result;
        }

        [Localizable(false)]
        public override string ToString()
        {
            // Marked non-localizable, so the labels stay fixed text.
            return "Name: " + Name + ", Description: " + Description;
        }

        private void InitializeValues(short nIDValue)
        {
            ID = nIDValue;
            // Defaults: Layout 2, empty cardholder filter, no additional info, no hardware
            // filters, and the seven transaction types below.
            Layout = 2;
            CardholderFilter = String.Empty;

            AdditionalInformation = new List<PhotoRecallAdditionalInfo>();
            HardwareFilter = new List<PhotoRecallHardwareFilter>();
            TransactionTypesFilter = new List<PhotoRecallTransType>()
                {
                    new PhotoRecallTransType()
                        {
                            // Each default transaction type carries the configuration ID passed
                            // in, so it matches the parent row when inserted.
                            PhotoRecallConfig_ID = nIDValue,
                            TransactionType_ID = (short)PremisysTransaction.AccessGranted        //5
                        },
                    new PhotoRecallTransType()
                        {
                            PhotoRecallConfig_ID = nIDValue,
                            TransactionType_ID = (short)PremisysTransaction.AccessDenied        //6
                        },
                    new PhotoRecallTransType()
                        {
                            PhotoRecallConfig_ID = nIDValue,
                            TransactionType_ID = (short)PremisysTransaction.CardNotFound     //21
                        },
                    new PhotoRecallTransType()
                        {
                            PhotoRecallConfig_ID = nIDValue,
                            TransactionType_ID = (short)PremisysTransaction.CardSubPartFailure     //22
                        },
                    new PhotoRecallTransType()
                        {
                            PhotoRecallConfig_ID = nIDValue,
                            TransactionType_ID = (short)PremisysTransaction.AlarmZoneCleared    //37
                        },
                    new PhotoRecallTransType()
                        {
                            PhotoRecallConfig_ID = nIDValue,
                            TransactionType_ID = (short)PremisysTransaction.AlarmZoneActive     //38
                        },
                    new PhotoRecallTransType()
                        {
                            PhotoRecallConfig_ID = nIDValue,
                            TransactionType_ID = (short)PremisysTransaction.AsynchronousAcknowledgeLogic     //53
                        }
                };
        }

        /// <summary>
        /// Builds a new database entity from the current values, always with CardHolderFilter_ID 0.
        /// The child lists are copied into fresh EntitySets. AddRange adds the same objects held in
        /// the lists rather than copies, so inserting the result attaches those objects to the
        /// caller's context.
        /// </summary>
        private PhotoRecallConfig BuildObjectFromValues()
        {
            var newFilter = new PhotoRecallConfig
            {
                PhotoRecallConfig_ID = ID,
                Layout_ID = Layout,
                CardHolderFilter_ID = 0
            };

            var additionalInfos = new System.Data.Linq.EntitySet<PhotoRecallAdditionalInfo>();
            additionalInfos.AddRange(AdditionalInformation);
            newFilter.PhotoRecallAdditionalInfos = additionalInfos;

            var hardwareFilters = new System.Data.Linq.EntitySet<PhotoRecallHardwareFilter>();
            hardwareFilters.AddRange(HardwareFilter);
            newFilter.PhotoRecallHardwareFilters = hardwareFilters;

            var transactionTypes = new System.Data.Linq.EntitySet<PhotoRecallTransType>();
            transactionTypes.AddRange(TransactionTypesFilter);
            newFilter.PhotoRecallTransTypes = transactionTypes;

            return newFilter;
        }
    }
}
