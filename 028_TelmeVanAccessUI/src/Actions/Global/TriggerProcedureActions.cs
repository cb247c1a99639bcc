/*
 * Builds the procedure tab in code and fills its command list from the ProcedureCommands enum. The
 * execute button runs Execute between PrepareCommandExecution and FinalizeCommandExecution and
 * passes on the result of the _Asi send. Any exception goes to the application's exception
 * handler, followed by HandleCommandExecutionError. The inherited status tab is removed.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI.Actions.Global
{
    /// <summary>
    /// Actions dialog of a trigger procedure: sends a procedure command (execute, abort or resume
    /// a delayed procedure, with its action prefix) to the controller that holds the procedure.
    /// A cross-controller procedure has no controller index and sends nothing.
    /// </summary>
    [System.ComponentModel.Localizable(false)]
    public class TriggerProcedureActions : ActionsBase
    {
        private TriggerProcedure _procedure;
        private TabPage _tabPageProcedure;
        private Label _labelName;
        private Label _labelNameProcedure;
        private ComboBox _comboBoxCommand;
        private Button _buttonExecute;

        public TriggerProcedureActions(TriggerProcedure procedure, IMainFormAccessMethods methods) : base(methods)
        {
            // InitializeComponent must run first, because it creates _buttonExecute, which the
            // next lines register and hook to the click handler.
            InitializeComponent();

            _procedure = procedure;
            _ExecuteButtons.Add(_buttonExecute);
            _TabControlActions.TabPages.Remove(_TabPageStatus);
            _buttonExecute.Click += _ButtonExecute_Click;
        }

        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = _procedure.DefaultIcon;
        }

        protected override void LoadControls()
        {
            try
            {
                _labelNameProcedure.Text = _procedure.Name;
                _comboBoxCommand.DataSource = Enum.GetValues(typeof(ProcedureCommands));
                // Preselects ExecutePrefix_0 so the list opens with a command chosen, and the
                // DropDownList style allows no typed value outside the enum.
                _comboBoxCommand.SelectedItem = ProcedureCommands.ExecutePrefix_0;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var exUI = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
                if (AppContext.One.ExHandler.Handle(exUI)) throw exUI;
            }
        }

        private bool Execute()
        {
            // Returning false skips the _Asi call, and FinalizeCommandExecution receives the
            // failed result.
            if (_procedure.ControllerId < 0 || _procedure.MercuryIndex < 0)
            {
                return false;
            }

            var command = (short)(ProcedureCommands)_comboBoxCommand.SelectedItem;
            // Convert.ToInt16 throws for an index above 32767, and the click handler's catch
            // reports it.
            return _Asi.ProcedureControlCommand(_procedure.ControllerId, Convert.ToInt16(_procedure.MercuryIndex), command, _ResultHandler);
        }

        private void _ButtonExecute_Click(object sender, EventArgs e)
        {
            try
            {
                PrepareCommandExecution();
                FinalizeCommandExecution(Execute());
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        /// <summary>
        /// Each string key passed to ApplyResources must match an entry in the resource file, which
        /// supplies the control's text, size and position.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TriggerProcedureActions));
            _tabPageProcedure = new TabPage { Name = "_tabPageProcedure" };
            _labelName = new Label { Name = "_labelName" };
            _labelNameProcedure = new Label { Name = "_labelNameProcedure", UseMnemonic = false };
            _comboBoxCommand = new ComboBox { Name = "_comboBoxCommand", DropDownStyle = ComboBoxStyle.DropDownList };
            _buttonExecute = new Button { Name = "_buttonExecute" };
            SuspendLayout();
            resources.ApplyResources(_tabPageProcedure, "_tabPageProcedure");
            resources.ApplyResources(_labelName, "_labelName");
            resources.ApplyResources(_labelNameProcedure, "_labelNameProcedure");
            resources.ApplyResources(_comboBoxCommand, "_comboBoxCommand");
            resources.ApplyResources(_buttonExecute, "_buttonExecute");
            _tabPageProcedure.Controls.AddRange(new Control[] { _labelName, _labelNameProcedure, _comboBoxCommand, _buttonExecute });
            _TabControlActions.TabPages.Add(_tabPageProcedure);
            resources.ApplyResources(this, "$this");
            Name = "TriggerProcedureActions";
            ResumeLayout(false);
        }
    }
}
