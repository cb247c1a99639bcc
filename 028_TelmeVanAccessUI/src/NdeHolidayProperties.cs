/*
 * Provides the edit dialog for an NdeHoliday, built on PropertiesBase. LoadControls copies the
 * holiday's name, description, start and end moments and lock action into the controls, and
 * GetControls writes the edited values back into the same object. The start and end moments are
 * each split across a date picker and a time picker. Two custom validators reject an end that
 * falls before the start, one checking the date and one checking the time of day. Load and save
 * failures are traced, wrapped and rethrown only when the exception handler asks for it.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.CustomValidation;

using TelmeVan.Premisys.Nde;
using TelmeVan.Access;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    internal class NdeHolidayProperties : PropertiesBase
    {
        /// <summary>
        /// The holiday being edited. It is the same instance as _AccessObject, so GetControls
        /// changes it in place.
        /// </summary>
        private NdeHoliday _ndeHoliday;

        private ComboBox _comboBoxActions;
        private Label _labelAction;
        private DateTimePicker _dateTimePickerEndDate;
        private Label _labelEndDate;
        private DateTimePicker _dateTimePickerStartDate;
        private Label _labelStartDate;
        private DateTimePicker _dateTimePickerEndTime;
        private Label _labelEndTime;
        private DateTimePicker _dateTimePickerStartTime;
        private Label _labelStartTime;
        private CustomValidator _customValidatorEndDate;
        private CustomValidator _customValidatorEndTime;
        
        /// <summary>The Designer container for all disposable components.</summary>
        private IContainer components = null;

        public NdeHolidayProperties(NdeHoliday ndeHoliday)
        {
            InitializeComponent();

            _AccessObject = ndeHoliday;
            _ndeHoliday = ndeHoliday;
        }

        /// <summary>
        /// Like the first constructor, but also sets IsEditMode from the caller.
        /// </summary>
        [Localizable(false)]
        public NdeHolidayProperties(NdeHoliday ndeHoliday, bool isEditMode)
        {
            InitializeComponent();

            _AccessObject = ndeHoliday;
            _ndeHoliday = ndeHoliday;
            this.IsEditMode = isEditMode;
        }

        protected override void LoadControls()
        {
            try
            {
                _TextBoxName.Text = _ndeHoliday.Name;
                _TextBoxDescription.Text = _ndeHoliday.Description;

                // Appends to the text already in the label rather than replacing it, so each call
                // adds the holiday text once more.
                _LabelInstructions.Text += Properties.Resources._NDE_Holiday_;

                // A DateTime.MinValue start counts as unset, so the pickers keep the defaults set
                // in InitializeComponent.
                if (_ndeHoliday.StartDateTime != DateTime.MinValue)
                {
                    _dateTimePickerStartDate.Value = _ndeHoliday.StartDateTime;
                    _dateTimePickerStartTime.Value = _ndeHoliday.StartDateTime;
                }

                if (_ndeHoliday.EndDateTime != DateTime.MinValue)
                {
                    _dateTimePickerEndDate.Value = _ndeHoliday.EndDateTime;
                    _dateTimePickerEndTime.Value = _ndeHoliday.EndDateTime;
                }

                // Maps the enum value straight to a list position, so the HolidayAction values
                // must match the order of the three combo items.
                _comboBoxActions.SelectedIndex = (int)_ndeHoliday.LockAction;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException exBO = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                // The wrapped exception is rethrown only when Handle returns true. Otherwise
                // loading stops quietly with the controls partly filled.
                if (AppContext.One.ExHandler.Handle(exBO))
                {
                    throw exBO;
                }
            }
        }

        protected override void GetControls()
        {
            try
            {
                _ndeHoliday.Name = _TextBoxName.Text.Trim();
                _ndeHoliday.Description = _TextBoxDescription.Text.Trim();

                // Takes the day from the date picker and the hour, minute and second from the time
                // picker. For example, a date picker showing some day at 10:00 and a time picker
                // showing 08:30:15 give that day at 08:30:15. Milliseconds are dropped.
                _ndeHoliday.StartDateTime = _dateTimePickerStartDate.Value.Date.AddHours(_dateTimePickerStartTime.Value.Hour).AddMinutes(_dateTimePickerStartTime.Value.Minute).AddSeconds(_dateTimePickerStartTime.Value.Second);
                _ndeHoliday.EndDateTime = _dateTimePickerEndDate.Value.Date.AddHours(_dateTimePickerEndTime.Value.Hour).AddMinutes(_dateTimePickerEndTime.Value.Minute).AddSeconds(_dateTimePickerEndTime.Value.Second);

                // A SelectedIndex of -1, meaning nothing is selected, would be cast to the enum
                // unchanged.
                _ndeHoliday.LockAction = (HolidayAction)((short)_comboBoxActions.SelectedIndex);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException exBO = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(exBO))
                {
                    throw exBO;
                }
            }
        }

        /// <summary>Clean up any resources being used.</summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NdeHolidayProperties));
            this._comboBoxActions = new System.Windows.Forms.ComboBox();
            this._labelAction = new System.Windows.Forms.Label();
            this._dateTimePickerEndTime = new System.Windows.Forms.DateTimePicker();
            this._labelEndTime = new System.Windows.Forms.Label();
            this._dateTimePickerStartTime = new System.Windows.Forms.DateTimePicker();
            this._labelStartTime = new System.Windows.Forms.Label();
            this._dateTimePickerEndDate = new System.Windows.Forms.DateTimePicker();
            this._labelEndDate = new System.Windows.Forms.Label();
            this._dateTimePickerStartDate = new System.Windows.Forms.DateTimePicker();
            this._labelStartDate = new System.Windows.Forms.Label();
            this._customValidatorEndDate = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorEndTime = new TelmeVan.CustomValidation.CustomValidator();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorEndDate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorEndTime)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._dateTimePickerEndDate);
            this._TabPageMain.Controls.Add(this._labelEndDate);
            this._TabPageMain.Controls.Add(this._dateTimePickerStartDate);
            this._TabPageMain.Controls.Add(this._labelStartDate);
            this._TabPageMain.Controls.Add(this._dateTimePickerEndTime);
            this._TabPageMain.Controls.Add(this._labelEndTime);
            this._TabPageMain.Controls.Add(this._dateTimePickerStartTime);
            this._TabPageMain.Controls.Add(this._labelStartTime);
            this._TabPageMain.Controls.Add(this._comboBoxActions);
            this._TabPageMain.Controls.Add(this._labelAction);
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelAction, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxActions, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelStartTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._dateTimePickerStartTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelEndTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._dateTimePickerEndTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelStartDate, 0);
            this._TabPageMain.Controls.SetChildIndex(this._dateTimePickerStartDate, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelEndDate, 0);
            this._TabPageMain.Controls.SetChildIndex(this._dateTimePickerEndDate, 0);
            // 
            // _comboBoxActions
            // 
            this._comboBoxActions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxActions.FormattingEnabled = true;
            this._comboBoxActions.Items.AddRange(new object[] {
            resources.GetString("_comboBoxActions.Items"),
            resources.GetString("_comboBoxActions.Items1"),
            resources.GetString("_comboBoxActions.Items2")});
            resources.ApplyResources(this._comboBoxActions, "_comboBoxActions");
            this._comboBoxActions.Name = "_comboBoxActions";
            // 
            // _labelAction
            // 
            resources.ApplyResources(this._labelAction, "_labelAction");
            this._labelAction.Name = "_labelAction";
            // 
            // _dateTimePickerEndTime
            // 
            resources.ApplyResources(this._dateTimePickerEndTime, "_dateTimePickerEndTime");
            this._dateTimePickerEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this._dateTimePickerEndTime.Name = "_dateTimePickerEndTime";
            this._dateTimePickerEndTime.ShowUpDown = true;
            this._dateTimePickerEndTime.Value = new System.DateTime(2015, 9, 23, 23, 59, 0, 0);
            // 
            // _labelEndTime
            // 
            resources.ApplyResources(this._labelEndTime, "_labelEndTime");
            this._labelEndTime.Name = "_labelEndTime";
            // 
            // _dateTimePickerStartTime
            // 
            resources.ApplyResources(this._dateTimePickerStartTime, "_dateTimePickerStartTime");
            this._dateTimePickerStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this._dateTimePickerStartTime.Name = "_dateTimePickerStartTime";
            this._dateTimePickerStartTime.ShowUpDown = true;
            this._dateTimePickerStartTime.Value = new System.DateTime(2015, 9, 23, 0, 0, 0, 0);
            // 
            // _labelStartTime
            // 
            resources.ApplyResources(this._labelStartTime, "_labelStartTime");
            this._labelStartTime.Name = "_labelStartTime";
            // 
            // _dateTimePickerEndDate
            // 
            resources.ApplyResources(this._dateTimePickerEndDate, "_dateTimePickerEndDate");
            this._dateTimePickerEndDate.Name = "_dateTimePickerEndDate";
            this._dateTimePickerEndDate.Value = new System.DateTime(2015, 1, 1, 0, 0, 0, 0);
            // 
            // _labelEndDate
            // 
            resources.ApplyResources(this._labelEndDate, "_labelEndDate");
            this._labelEndDate.Name = "_labelEndDate";
            // 
            // _dateTimePickerStartDate
            // 
            resources.ApplyResources(this._dateTimePickerStartDate, "_dateTimePickerStartDate");
            this._dateTimePickerStartDate.Name = "_dateTimePickerStartDate";
            this._dateTimePickerStartDate.Value = new System.DateTime(2015, 1, 1, 0, 0, 0, 0);
            // 
            // _labelStartDate
            // 
            resources.ApplyResources(this._labelStartDate, "_labelStartDate");
            this._labelStartDate.Name = "_labelStartDate";
            // 
            // _customValidatorEndDate
            // 
            this._customValidatorEndDate.ControlToValidate = this._dateTimePickerEndDate;
            resources.ApplyResources(this._customValidatorEndDate, "_customValidatorEndDate");
            this._customValidatorEndDate.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorEndDate_Validating);
            // 
            // _customValidatorEndTime
            // 
            this._customValidatorEndTime.ControlToValidate = this._dateTimePickerEndTime;
            resources.ApplyResources(this._customValidatorEndTime, "_customValidatorEndTime");
            this._customValidatorEndTime.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorEndTime_Validating);
            // 
            // NdeHolidayProperties
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "NdeHolidayProperties";
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorEndDate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorEndTime)).EndInit();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Marks the end date invalid only when the start date is strictly later. Times are
        /// ignored, so a holiday that starts and ends on the same day passes.
        /// </summary>
        private void _customValidatorEndDate_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;

                if (_dateTimePickerStartDate.Value.Date > _dateTimePickerEndDate.Value.Date)
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        private void _customValidatorEndTime_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;

                // Times are compared only when both dates fall on the same day. When the end day
                // is later, any pair of times is accepted.
                if (_dateTimePickerStartDate.Value.Date == _dateTimePickerEndDate.Value.Date)
                {
                    // Only a start time strictly later than the end time fails, so equal times are
                    // valid.
                    if (_dateTimePickerStartTime.Value.TimeOfDay > _dateTimePickerEndTime.Value.TimeOfDay)
                    {
                        e.Valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }
    }
}
