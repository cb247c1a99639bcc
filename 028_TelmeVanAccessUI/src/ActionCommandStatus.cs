using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Displays a modal dialog box showing the status of mercury commands.
    /// </summary>
    public partial class ActionCommandStatus : Form
    {
        // private variables
        private TelmeVan.Access.Common.MercuryCmdManager _CommandManager;
        private TelmeVan.Access.Common.MercuryCmdManagerAsyncState _State;

        /// <summary>
        /// The command status dialog box constructor.
        /// </summary>
        /// <param name="manager">The mercury command manager associated with the command execution.</param>
        /// <param name="state">The state the mercury command manager was in when the command execution finished.</param>
        public ActionCommandStatus( MercuryCmdManager manager, MercuryCmdManagerAsyncState state )
        {
            // initialize the form
            this.InitializeComponent();

            // if an invalid manager was passed in then exit
            this._CommandManager = manager;
            this._State = state;
            if (this._CommandManager == null)
            {
                return;
            }

            // load the objects once the component are initialized
            this.LoadStatuses();
        }

        private void LoadStatuses()
        {
            // add command successes to the status list
            foreach( MercuryCmd element in this._CommandManager.CmdSuccesses )
            {
                ListViewItem item = new ListViewItem( element.PanelNumber.ToString() );
                item.SubItems.Add( element.Computer );
                item.SubItems.Add( Constant.CmdSuccess );
                this._ListViewCommandStatuses.Items.Add( item );
            }

            // add command failures to the status list
            foreach( MercuryCmd element in this._CommandManager.CmdFailures )
            {
                ListViewItem item = new ListViewItem( element.PanelNumber.ToString() );
                item.SubItems.Add( element.Computer );
                item.SubItems.Add( Constant.CmdFailed );
                this._ListViewCommandStatuses.Items.Add( item );
            }
        }
    }
}
