/*
 * Action panel built on ActionControlBase that adds an instruction label to the inherited group
 * box and turns the execute button on. CardNumber starts at -1 and FreepassArea at 0, and nothing
 * here changes either.
 */
using System.Windows.Forms;
using TelmeVan.Access;
using TelmeVan.AccessUI.AccessForm;

namespace TelmeVan.AccessUI.Controls
{
    /// <summary>
    /// Configure action for revoking antipassback
    /// </summary>
    public class ActionAntipassbackFreePass : ActionControlBase
    {
        public int CardNumber
        {
            get { return _CardNumber; }
        }

        public int FreepassArea
        {
            get { return _FreepassArea; }
        }

        private const int DEFAULT_CARD_NUMBER = -1;
        private const int ONE_FREE_PASS_VALUE = 0;
        private int _FreepassArea;
        private int _CardNumber = DEFAULT_CARD_NUMBER;
        private System.Windows.Forms.Label _LabelInstructions;


        #region Controls Constructor, Destructor and InitializeComponent

        public ActionAntipassbackFreePass()
            : base()
        {

            //This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Setting index 0 twice leaves the label frontmost and the button second in z-order.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionAntipassbackFreePass));
            _LabelInstructions = new System.Windows.Forms.Label();
            this._GroupBoxCommand.SuspendLayout();
            this.SuspendLayout();
            // 
            // _GroupBoxCommand
            // 
            resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
            this._GroupBoxCommand.BackColor = System.Drawing.Color.Transparent;
            this._GroupBoxCommand.Controls.Add(this._LabelInstructions);
            this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelInstructions, 0);
            // 
            // _ButtonExecute
            // 
            resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._LabelInstructions.Name = "_LabelInstructions";
            // 
            // ActionAntipassbackFreePass
            // 
            resources.ApplyResources(this, "$this");

            this.Name = "ActionAntipassbackFreePass";

            ShowExecuteButton = true;

            this._GroupBoxCommand.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

    }
}
