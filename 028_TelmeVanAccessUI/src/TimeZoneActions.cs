/*
 * The actions dialog of a time zone. The constructor builds the controls, adds the execute button
 * to the base list, removes the status tab and hooks the click. LoadControls shows the name and
 * fills the command lookup. The click converts the selected command to short and sends it with the
 * time zone id. PrepareCommandExecution runs before the send, and FinalizeCommandExecution
 * receives the result.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Controls;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Actions dialog of a time zone: sends one of the time zone commands (temporary or override
    /// set and clear, release, refresh) to every controller that holds the time zone.
    /// </summary>
    [System.ComponentModel.Localizable(false)]
    public class TimeZoneActions : ActionsBase
    {
        private TimeZone _timeZone;
        private TabPage _tabPageTimeZone;
        private Label _labelName;
        private Label _labelNameTimeZone;
        private ActionLookupControl _actionLookupTimeZoneCommand;

        public TimeZoneActions(TimeZone timeZone, IMainFormAccessMethods methods) : base(methods)
        {
            // This has to run first, because it creates _actionLookupTimeZoneCommand, which is
            // used below.
            InitializeComponent();

            _timeZone = timeZone;
            _ExecuteButtons.Add(_actionLookupTimeZoneCommand.ButtonExecute);
            // A time zone has no status report of its own.
            _TabControlActions.TabPages.Remove(_TabPageStatus);
            _actionLookupTimeZoneCommand.ButtonExecute.Click += _ButtonExecute_Click;
        }

        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = _timeZone.DefaultIcon;
        }

        protected override void LoadControls()
        {
            try
            {
                _labelNameTimeZone.Text = _timeZone.Name;
                // The lookup shows Name, uses ID as its value, and uses Description as the extra
                // column.
                _actionLookupTimeZoneCommand.InitializeControl(LookupTable.TimeZoneCommand, "Name", "ID", "Description", null);
            }
            catch (IDDataException exIDData)
            {
                // An IDDataException is rethrown as it is, and only if the handler asks. Other
                // errors are traced and wrapped in AccessUIException.
                if (AppContext.One.ExHandler.Handle(exIDData)) throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var exUI = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
                if (AppContext.One.ExHandler.Handle(exUI)) throw exUI;
            }
        }

        private void _ButtonExecute_Click(object sender, EventArgs e)
        {
            try
            {
                PrepareCommandExecution();
                // If nothing is selected, SelectedValue is null, and Convert.ToInt16 turns null
                // into 0.
                var command = Convert.ToInt16(_actionLookupTimeZoneCommand.SelectedValue);
                FinalizeCommandExecution(_Asi.TimeZoneControlCommand(Convert.ToInt16(_timeZone.TimeZone_ID), command, _ResultHandler));
            }
            catch (Exception ex)
            {
                // Errors are handled but never rethrown, and HandleCommandExecutionError runs
                // afterwards.
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        /// <summary>
        /// Creates the controls of the time zone tab, applies their resources and adds the tab to
        /// the base tab control.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TimeZoneActions));
            _tabPageTimeZone = new TabPage { Name = "_tabPageTimeZone" };
            _labelName = new Label { Name = "_labelName" };
            _labelNameTimeZone = new Label { Name = "_labelNameTimeZone", UseMnemonic = false };
            _actionLookupTimeZoneCommand = new ActionLookupControl { Name = "_actionLookupTimeZoneCommand", ShowExecuteButton = true };
            SuspendLayout();
            resources.ApplyResources(_tabPageTimeZone, "_tabPageTimeZone");
            resources.ApplyResources(_labelName, "_labelName");
            resources.ApplyResources(_labelNameTimeZone, "_labelNameTimeZone");
            resources.ApplyResources(_actionLookupTimeZoneCommand, "_actionLookupTimeZoneCommand");
            _tabPageTimeZone.Controls.AddRange(new Control[] { _labelName, _labelNameTimeZone, _actionLookupTimeZoneCommand });
            _TabControlActions.TabPages.Add(_tabPageTimeZone);
            resources.ApplyResources(this, "$this");
            Name = "TimeZoneActions";
            ResumeLayout(false);
        }
    }
}
