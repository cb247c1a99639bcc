// Stand-in for the TelmeVan client's scheduling module (TelmeVan.Scheduling): the step panels of
// the door lock/unlock task wizard.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace TelmeVan.Scheduling.UI.SchedulingWizard.StepPanels
{
    /// <summary>The doors step; its parameters name the one door a task is for ("Selected LinkNode ID").</summary>
    public class DoorsListPanel : WizardPanel
    {
        public const string KeySelectedLinkNodeId = "Selected LinkNode ID";

        public DoorsListPanel(WizardPanel parent, WizardParameter[] parameters) : base(parent, parameters)
        {
        }
    }

    /// <summary>The schedule step; KeyClientOffset hands it the server clock's offset from this machine's, in minutes.</summary>
    public class ScheduleMainPanel : WizardPanel
    {
        public const string KeyClientOffset = "Client Offset";
        public const string KeyStartTime = "Start Time";

        public ScheduleMainPanel(WizardPanel parent, WizardParameter[] parameters) : base(parent, parameters)
        {
        }
    }

    /// <summary>The door lock/unlock task: whether the door is locked or unlocked, and when (this machine's time).</summary>
    public class DoorLockUnlockTasksListPanel : WizardPanel
    {
        public const string KeyUnlock = "Unlock";

        private readonly RadioButton _radioButtonLock;
        private readonly RadioButton _radioButtonUnlock;
        private readonly DateTimePicker _dateTimePickerStart;

        public DoorLockUnlockTasksListPanel(WizardPanel parent, WizardParameter[] parameters) : base(parent, parameters)
        {
            Size = new Size(300, 90);
            _radioButtonLock = new RadioButton { Name = "_radioButtonLock", Text = "Lock", Location = new Point(12, 12), Checked = true };
            _radioButtonUnlock = new RadioButton { Name = "_radioButtonUnlock", Text = "Unlock", Location = new Point(130, 12) };
            _dateTimePickerStart = new DateTimePicker { Name = "_dateTimePickerStart", Location = new Point(12, 50), Width = 276, Format = DateTimePickerFormat.Custom, CustomFormat = "g" };
            Controls.AddRange(new Control[] { _radioButtonLock, _radioButtonUnlock, _dateTimePickerStart });
        }

        public bool Unlock
        {
            get { return _radioButtonUnlock.Checked; }
            set { _radioButtonUnlock.Checked = value; _radioButtonLock.Checked = !value; }
        }

        public DateTime StartTime
        {
            get { return _dateTimePickerStart.Value; }
            set { _dateTimePickerStart.Value = value; }
        }

        public override IEnumerable<WizardParameter> ChosenValues
        {
            get
            {
                yield return new WizardParameter(KeyUnlock, Unlock, GetType());
                yield return new WizardParameter(ScheduleMainPanel.KeyStartTime, StartTime, typeof(ScheduleMainPanel));
            }
        }
    }
}
