using System;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.PropertiesDialogs;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Provides an access control Ralvaria Reader
    /// </summary>
    public class RalvariaReader : ACR
    {
        /// <summary>
        /// Gets or sets the paired reader
        /// </summary>
        public RalvariaReader PairedReader { get; set; }
      
        /// <summary>
        /// Initializes a RalvariaReader
        /// </summary>
        public RalvariaReader()
        {
        }

        /// <summary>
        /// Constructor for the ACR object
        /// </summary>
        /// <param name="linkNode"></param>
        public RalvariaReader(LinkNode linkNode) : base (linkNode)
        {
        }

        /// <summary>
        /// Constructor for the ACR object. Sets the AccessControlReaderId
        /// </summary>
        /// <param name="databaseId"></param>
        /// <param name="parent"></param>
        public RalvariaReader(int databaseId, object parent)
            : base(databaseId, parent)
        {
        }

        /// <summary>
        /// Constructor for the ACR object. Sets the AccessControlReaderId,MercuryIndex
        /// </summary>
        /// <param name="databaseId"></param>
        /// <param name="mercuryIndex"></param>
        /// <param name="parent"></param>
        public RalvariaReader(int databaseId, int mercuryIndex, object parent)
            : base(databaseId, mercuryIndex, parent)
        {
        }

        /// <summary>
        /// Constructor for the ACR object. Sets the AccessControlReaderId,ScpId,MercuryIndex,ReaderConfiguration, PairedAcrId, ReaderId, Anti-Passback values
        /// </summary>
        /// <param name="databaseId"></param>
        /// <param name="scpId"></param>
        /// <param name="mercuryIndex"></param>
        /// <param name="readerConfigurationId"></param>
        /// <param name="pairedAcrId"></param>
        /// <param name="readerId"></param>
        /// <param name="antiPassbackAreaInId"></param>
        /// <param name="antiPassbackAreaToId"></param>
        /// <param name="parent"></param>
        public RalvariaReader(int databaseId, int scpId, int mercuryIndex,
                            int readerConfigurationId, int pairedAcrId, int readerId,
                            int antiPassbackAreaInId, int antiPassbackAreaToId, object parent)
            : base(databaseId, scpId, mercuryIndex, readerConfigurationId, pairedAcrId, -1,
            readerId, -1, -1, -1, -1,
            -1, -1, -1, -1,
            -1, -1, -1, -1,
            -1, -1, -1, -1, -1,
            antiPassbackAreaInId, antiPassbackAreaToId, -1, -1, -1,
            -1, -1, -1, -1, -1, -1, -1, -1, parent)
        {
        }

        /// <summary>
        /// Gets the properties dialog associated with Reader object
        /// </summary>
        /// <returns></returns>
        public override PropertiesBase GetPropertiesDialog()
        {
            // The first dialog is opened with the current flag, and every later call opens in edit
            // mode, because the flag is set to true only after the dialog is created.
            var propertiesBase = new RalvariaReaderProperties(this, isEditMode);

            isEditMode = true;

            return propertiesBase;
        }

        /// <summary>
        /// Updates the reader name based on the SIO Name and point index passed.
        /// </summary>
        /// <param name="sioName">name of the SIO Board</param>
        /// <param name="pointIndex">point index on the board</param>
        public override void UpdateNameBasedOnIoBoard(string sioName, int pointIndex)
        {
            // The point index is zero-based, so the displayed number is one higher: index 0 on
            // board "A" gives reader 1.
            Name = string.Format(Access.Common.ResUI._0__Ralvaria_Reader__1_, sioName, pointIndex + 1);
            if (Link != null)
            {
                // The link node keeps its own copy of the name, so it is updated here too to keep
                // it matching.
                Link.Name = Name;
            }
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            var hasPermission = true;

            // Reader permissions are checked through the door permission for this node, not a
            // reader-specific permission.
            hasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForDoor(_nodeId, permissionType, false);

            return hasPermission;
        }

        /// <inheritdoc />
        /// <summary>
        ///     Updates core data and related data from the reader.  If the AntipassbackId's are populated,
        ///     Updates the PairedAcrId's anti-passback id's as well.
        /// </summary>
        public override void Update()
        {
            base.Update();

            // Only configurations 11 and 12 are paired handheld readers. Every other
            // configuration, and any reader without a pair (-1), needs only the base update.
            if ((ReaderConfigurationId != 11 && ReaderConfigurationId != 12) || PairedAcrId == -1)
            {
                return;
            }

            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The pair has to be on the same SCP. A paired id on a different panel matches
                // nothing and is skipped silently.
                var acr = dc.AccessControlReaders.FirstOrDefault(s =>
                    s.ACR_ID == PairedAcrId && s.SCP_ID == ScpId);

                // A paired row with configuration 0 is left alone and is not converted into a
                // pair.
                if (acr == null || acr.Reader_Cfg_ID == 0)
                {
                    return;
                }

                // anti-pass back areas in and to need to be swapped,
                // each Ralvaria reader is still anti-passback to ensure both readers are recording
                acr.Anti_Passback_Area_In_ID = (short)AntiPassbackAreaToId;
                // The paired row is written with this reader's areas swapped, for example In=3,
                // To=5 here becomes In=5, To=3 on the pair. The short cast truncates values
                // outside the Int16 range.
                acr.Anti_Passback_Area_to_ID = (short)AntiPassbackAreaInId;

                // The pair always gets the opposite configuration, so 11 here makes the pair 12
                // and 12 makes it 11.
                switch (ReaderConfigurationId)
                {
                    case 11:
                        acr.Reader_Cfg_ID = 12;
                        break;
                    case 12:
                        acr.Reader_Cfg_ID = 11;
                        break;
                }

                dc.SubmitChanges();
            }
        }

        /// <inheritdoc />
        /// <summary>
        ///     Deletes core data and related data from the panel. If the ReaderConfigurationId
        ///     is equal to Ralvaria and the Reader is paired then the paired readers
        ///     settings need to be unpaired and standard reader settings need to be restored.
        /// </summary>
        public override void Delete()
        {
            // The pair is reset before the base delete, while PairedAcrId and ScpId still describe
            // the pair.
            if ((ReaderConfigurationId == 11 || ReaderConfigurationId == 12) && PairedAcrId != -1)
            {
                using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var acr = dc.AccessControlReaders.FirstOrDefault(s =>
                        s.ACR_ID == PairedAcrId && s.SCP_ID == ScpId);

                    if (acr != null && acr.Reader_Cfg_ID != 0)
                    {
                        acr.Pair_ACR_ID = null;
                        acr.Anti_Passback_Area_In_ID = null;
                        acr.Anti_Passback_Area_to_ID = null;
                        // The pair is returned to configuration 10 with its pairing and
                        // anti-passback fields cleared, so it is left as an unpaired standalone
                        // reader.
                        acr.Reader_Cfg_ID = 10;
                        dc.SubmitChanges();
                    }
                }
            }

            base.Delete();
        }

        /// <summary>
        /// For paired readers, gets the details of the other reader associated with the reader
        /// The reader Id of the paired readers will be stored in the PairedReader property
        /// </summary>
        public void ReadPairedRalvariaReader()
        {
            if ((ReaderConfigurationId != 11 && ReaderConfigurationId != 12) || PairedAcrId == -1)
            {
                return;
            }
            
            // This only constructs the reader with its id and parent. No data for the paired
            // reader is read here.
            PairedReader = new RalvariaReader(PairedAcrId, Parent);
        }
    }
}
