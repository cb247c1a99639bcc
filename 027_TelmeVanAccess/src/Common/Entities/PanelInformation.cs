using TelmeVan.Access.Common.ReplyClasses;
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.Entities
{
    /// <summary>
    /// Information about an Mercury Access Control Panel.
    /// </summary>
    [Serializable]
    public class PanelInformation
    {
        //
        // private member structures
        //
        bool _bPanelInformationFound;

        /// <summary>
        /// Each structure below is paired with an Exists flag further down; the flag, not the
        /// structure, tells whether the data service actually held that record, since the
        /// constructors fill every slot even when nothing was found.
        /// </summary>
        MERC_CMD_NEWSCP _createSCPStructure;
        MERC_CMD_SCP_SCP _scpDeviceConfigurationStructure;
        MERC_CMD_CARDDATABASE _cardDatabaseStructure;
        MERC_CMD_TRANINDEX _transactionIndexStructure;
        MERC_CMD_ELEV_ACCESS_LEVEL_SPEC _elevAccessLevelSpecStructure;
        SCPReplyIDReport _scpIDReport;


        /// <summary>
        /// These flags are kept apart from the structures so that callers can learn which records
        /// exist without the contents being loaded.
        /// </summary>
        bool _bCreateSCPExists;
        bool _bSCPDeviceConfigurationExists;
        bool _bCardDatabase;
        bool _bElevAccessLevelSpecExists;
        bool _bTransactionIndexExists;
        bool _bLastIDReportExists;

        //
        // End member structures
        //

        /// <summary>
        /// When true, indicates that panel information was found in the data service
        /// when the information was requested.
        /// </summary>
        public bool FoundInService
        {
            // Only the full constructor sets this to true; the parameterless constructor leaves it
            // false, so a default instance reads as "not found in the service".
            get { return _bPanelInformationFound; }
            set { _bPanelInformationFound = value; }
        }

        /// <summary>
        /// True when "Create SCP" information is available;
        /// false otherwise.
        /// </summary>
        public bool CreateSCPExists
        {
            get { return _bCreateSCPExists; }
            set { _bCreateSCPExists = value; }
        }

        /// <summary>
        /// Access to the "Create SCP" information stored in the data service
        /// for this panel
        /// </summary>
        public MERC_CMD_NEWSCP CreateSCPStructure
        {
            get { return _createSCPStructure; }
            set { _createSCPStructure = value; }
        }

        /// <summary>
        /// True when SCP device configuration information is available;
        /// false, otherwise
        /// </summary>
        public bool SCPDeviceConfigurationExists
        {
            get { return _bSCPDeviceConfigurationExists; }
            set { _bSCPDeviceConfigurationExists = value; }
        }

        /// <summary>
        /// Access to the SCP device configuration information stored in the data service
        /// for this panel.
        /// </summary>
        public MERC_CMD_SCP_SCP SCPDeviceConfigurationStructure
        {
            get { return _scpDeviceConfigurationStructure; }
            set { _scpDeviceConfigurationStructure = value; }
        }

        /// <summary>
        /// When true, the panel has cardholder information
        /// </summary>
        public bool CardDatabaseExists
        {
            // The backing field lacks the Exists suffix the other flags use, but it plays the same
            // role for the card database.
            get { return _bCardDatabase; }
            set { _bCardDatabase = value; }
        }

        /// <summary>
        /// Access to the SCP Card Database information
        /// </summary>
        public MERC_CMD_CARDDATABASE CardDatabaseStructure
        {
            get { return _cardDatabaseStructure; }
            set { _cardDatabaseStructure = value; }
        }

        /// <summary>
        /// When true, the panel has elevator controller information
        /// </summary>
        public bool ElevAccessLevelSpecExists
        {
            get { return _bElevAccessLevelSpecExists; }
            set { _bElevAccessLevelSpecExists = value; }
        }

        /// <summary>
        /// Access to the SCP elevator controller
        /// </summary>
        public MERC_CMD_ELEV_ACCESS_LEVEL_SPEC ElevAccessLevelSpecStructure
        {
            get { return _elevAccessLevelSpecStructure; }
            set { _elevAccessLevelSpecStructure = value; }
        }

        /// <summary>
        /// When true, the panel has transaction details.
        /// </summary>
        public bool TransactionIndexExists
        {
            get { return _bTransactionIndexExists; }
            set { _bTransactionIndexExists = value; }
        }

        /// <summary>
        /// Access to the SCP transaction index
        /// </summary>
        public MERC_CMD_TRANINDEX TransactionIndexStructure
        {
            get { return _transactionIndexStructure; }
            set { _transactionIndexStructure = value; }
        }

        /// <summary>
        /// When true, the panel has the last ID report.
        /// </summary>
        public bool LastIDReportExists
        {
            get { return _bLastIDReportExists; }
            set { _bLastIDReportExists = value; }
        }

        /// <summary>
        /// Access to the SCP last ID report
        /// </summary>
        public SCPReplyIDReport LastIDReport
        {
            get { return _scpIDReport; }
            set { _scpIDReport = value; }
        }

        /// <summary>
        /// Empty panel information container.
        /// </summary>
        [Localizable(false)]
        public PanelInformation()
        {
            // Every structure is given a fresh instance rather than left unset, so readers may
            // touch a structure whose flag is false without first checking for null.
            try
            {
                _bCreateSCPExists = false;
                _createSCPStructure = new MERC_CMD_NEWSCP();
                _bSCPDeviceConfigurationExists = false;
                _scpDeviceConfigurationStructure = new MERC_CMD_SCP_SCP();
                _bCardDatabase = false;
                _cardDatabaseStructure = new MERC_CMD_CARDDATABASE();
                _bElevAccessLevelSpecExists = false;
                _elevAccessLevelSpecStructure = new MERC_CMD_ELEV_ACCESS_LEVEL_SPEC();
                _bTransactionIndexExists = false;
                _transactionIndexStructure = new MERC_CMD_TRANINDEX();
                _bLastIDReportExists = false;
                // The empty ID report is marked unreliable so that a placeholder report is never
                // taken for one read from the panel.
                _scpIDReport = new SCPReplyIDReport();
                _scpIDReport.ReportIsReliable = false;
                // An empty container means nothing was found; the full constructor is the one that
                // sets this to true.
                _bPanelInformationFound = false;
            }
            catch (Exception ex)
            {
                // The exception is written to the trace and rethrown with its original stack, so
                // callers still see the failure.
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Constructor for when we only want to know whether the information exists
        /// </summary>
        /// <param name="bCreateExists">When true, create information exists in the data service</param>
        /// <param name="bDeviceConfigExists">When true, device config information exists in the data service</param>
        /// <param name="bCardDatabaseExists">When true, card information exists in the data service</param>
        /// <param name="bTranIndexExists">When true, transaction index exists in the data service</param>
        /// <param name="bIDReportExists">When true, ID Report information exists in the data service</param>
        public PanelInformation(
            bool bCreateExists,
            bool bDeviceConfigExists,
            bool bCardDatabaseExists,
            bool bTranIndexExists,
            bool bIDReportExists)
        : this(
            bCreateExists,
            new MERC_CMD_NEWSCP(),
            bDeviceConfigExists,
            new MERC_CMD_SCP_SCP(),
            bCardDatabaseExists,
            new MERC_CMD_CARDDATABASE(),
            false,
            new MERC_CMD_ELEV_ACCESS_LEVEL_SPEC(),
            bTranIndexExists,
            new MERC_CMD_TRANINDEX(),
            bIDReportExists,
            new SCPReplyIDReport()
        )
        {
        }

        /// <summary>
        /// Container for panel information.
        /// </summary>
        /// <param name="bCreateExists">When true, information pertaining to the create SCP command exists</param>
        /// <param name="createSCP">The structure housing the create SCP information</param>
        /// <param name="bDeviceConfigExists">When true, device configuration information exists</param>
        /// <param name="scpDeviceConfig">The device configuration information</param>
        /// <param name="bCardDatabaseExists">When true, card information exists</param>
        /// <param name="scpCardDB">The card information</param>
        /// <param name="bElevAccessLevelSpecExists">When true, elevator controller information exists</param>
        /// <param name="scpElevAccessLevelSpec">The Elevator Controller</param>
        /// <param name="bTranIndexExists">When true, transaction index exists</param>
        /// <param name="tranIndex">The transaction index</param>
        /// <param name="bIDReportExists">When true, ID report information exists.</param>
        /// <param name="idReport">The ID report information</param>
        [Localizable(false)]
        public PanelInformation(
            bool bCreateExists,
            MERC_CMD_NEWSCP createSCP,
            bool bDeviceConfigExists,
            MERC_CMD_SCP_SCP scpDeviceConfig,
            bool bCardDatabaseExists,
            MERC_CMD_CARDDATABASE scpCardDB,
            bool bElevAccessLevelSpecExists,
            MERC_CMD_ELEV_ACCESS_LEVEL_SPEC scpElevAccessLevelSpec,
            bool bTranIndexExists,
            MERC_CMD_TRANINDEX tranIndex,
            bool bIDReportExists,
            SCPReplyIDReport idReport)
        {
            // Structures are stored as passed, and no flag is checked against its structure, so a
            // true flag may arrive with an empty or null structure; callers decide what the pair
            // means.
            try
            {
                _bCreateSCPExists = bCreateExists;
                _createSCPStructure = createSCP;
                _bSCPDeviceConfigurationExists = bDeviceConfigExists;
                _scpDeviceConfigurationStructure = scpDeviceConfig;
                _bCardDatabase = bCardDatabaseExists;
                _cardDatabaseStructure = scpCardDB;
                _bElevAccessLevelSpecExists = bElevAccessLevelSpecExists;
                _elevAccessLevelSpecStructure = scpElevAccessLevelSpec;
                _bTransactionIndexExists = bTranIndexExists;
                _transactionIndexStructure = tranIndex;
                _bLastIDReportExists = bIDReportExists;
                // The reliability of the ID report is left exactly as the caller built it; only
                // the parameterless constructor forces it to false.
                _scpIDReport = idReport;

                // Any use of this constructor, including the flags-only overload that chains here
                // with empty structures and the elevator flag fixed at false, marks the panel as
                // found in the service.
                _bPanelInformationFound = true;
            }
            catch (Exception ex)
            {
                // This is the same trace-and-rethrow as in the parameterless constructor, so a
                // failure is logged here and then propagated.
                ex.WriteToTrace();
                throw;
            }
        }
    }
}
