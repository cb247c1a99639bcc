namespace TelmeVan.Access.Common.Entities
{
    /// <summary>
    /// Entity class for returning the status of a panel.
    /// </summary>
    public class PanelStatusResult
    {
        /// <summary>
        /// The panel ID of the panel whose status was acquired.
        /// </summary>
        public int PanelID { get; set; }

        /// <summary>
        /// The name of the panel whose status was acquired.
        /// </summary>
        public string PanelName { get; set; }

        /// <summary>
        /// The command manager whose socket was modified during communications with the panel.
        /// </summary>
        public MercuryCmdManager CommandManager { get; set; }

        /// <summary>
        /// The result whose panel status was determined.
        /// (Online, Offline, Timed Out)
        /// </summary>
        public PanelStatus ResultingStatus { get; set; }

        /// <summary>
        /// Default, parameterless constructor
        /// Creates an empty object to assign values for sending.
        /// </summary>
        public PanelStatusResult() : this(0, string.Empty, new MercuryCmdManager(), PanelStatus.Unspecified)
        {

        }

        /// <summary>
        /// Creates a PanelStatusResult object with the input object values.
        /// </summary>
        /// <param name="nPanelID"></param>
        /// <param name="sPanelName"></param>
        /// <param name="cmdManager"></param>
        /// <param name="resultStatus"></param>
        public PanelStatusResult(int nPanelID, string sPanelName, MercuryCmdManager cmdManager, PanelStatus resultStatus)
        {
            // Values are stored as given, with no check; a null name or command manager passed
            // here stays null.
            PanelID = nPanelID;
            PanelName = sPanelName;
            // The command manager is carried back because its socket may have changed while the
            // panel was being contacted, and callers need that same instance rather than a new
            // one.
            CommandManager = cmdManager;
            ResultingStatus = resultStatus;
        }
    }
}
