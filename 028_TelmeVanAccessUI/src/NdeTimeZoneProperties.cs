/*
 * Lets the user edit an NdeTimeZone business object on a Windows Forms properties page derived
 * from PropertiesBase: its name, description, start and end times of day, and a set of weekdays
 * kept as a bit mask. The LoadControls override copies the object's values into the controls, and
 * the GetControls override writes the control values back onto the same instance. Two custom
 * validators check the input: one rejects a page with no weekday checked, the other rejects an end
 * time earlier than the start time. Errors during load and save are traced and wrapped in
 * AccessUIException, which is rethrown only when the application exception handler returns true.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.BusinessObject;
using TelmeVan.Common;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Summary description for NdeTimeZoneProperties.
    /// </summary>
    internal class NdeTimeZoneProperties : PropertiesBase
    {
        /// <summary>
        /// NdeTimeZone.
        /// </summary>
        private NdeTimeZone _ndeTimeZone;

        #region Constructors

        /// <summary>
        /// Class constructor.
        /// </summary>
        /// <param name="ndeTimeZone">NDE time zone object.</param>
        public NdeTimeZoneProperties(NdeTimeZone ndeTimeZone)
        {
            InitializeComponent();
            // Both fields refer to the same object: _AccessObject is the base class's reference
            // and _ndeTimeZone is the typed one used by load and save. InitializeComponent runs
            // first so that the controls exist before anything touches them.
            _AccessObject = ndeTimeZone;
            _ndeTimeZone = ndeTimeZone;
        }

        /// <summary>
        /// Class constructor.
        /// </summary>
        /// <param name="ndeTimeZone">NDE time zone object.</param>
        /// <param name="isEditMode">Edit mode.</param>
        [System.ComponentModel.Localizable(false)]
        public NdeTimeZoneProperties(NdeTimeZone ndeTimeZone, bool isEditMode)
        {
            InitializeComponent();
            _AccessObject = ndeTimeZone;
            _ndeTimeZone = ndeTimeZone;
            // Only this constructor sets IsEditMode; the other leaves it at the base class value.
            IsEditMode = isEditMode;
        }
        #endregion

        #region Page Load

        /// <summary>
        /// Populate control values from the NDE time zone object.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                _TextBoxName.Text = _ndeTimeZone.Name;
                _TextBoxDescription.Text = _ndeTimeZone.Description;
                // The resource text is appended to the base instruction label, not assigned over
                // it.
                _LabelInstructions.Text += TelmeVan.AccessUI.Properties.Resources._NDE_Time_Zone_;
                // DateTime.MinValue marks an unset time, so the picker keeps its designer default
                // of 08:00 (or 17:00 for the end picker) rather than showing MinValue.
                if (_ndeTimeZone.StartDateTime != DateTime.MinValue)
                {
                    _dateTimePickerStartTime.Value = _ndeTimeZone.StartDateTime;
                }
                if (_ndeTimeZone.EndDateTime != DateTime.MinValue)
                {
                    _dateTimePickerEndTime.Value = _ndeTimeZone.EndDateTime;
                }
                LoadCurrentWeekdays();
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                var uiException = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, e);
                // When Handle returns false the exception is swallowed, and the page stays open
                // with whatever controls were filled before the failure.
                if (AppContext.One.ExHandler.Handle(uiException)) throw uiException;
            }
        }

        #endregion

        #region Page Unload

        /// <summary>
        /// Update the NDE time zone object with the value of each control.
        /// </summary>
        protected override void GetControls()
        {
            try
            {
                _ndeTimeZone.Name = _TextBoxName.Text.Trim();
                _ndeTimeZone.Description = _TextBoxDescription.Text.Trim();
                // The picker's full DateTime is stored, including its date part, although the
                // end-time validator compares only TimeOfDay.
                _ndeTimeZone.StartDateTime = _dateTimePickerStartTime.Value;
                _ndeTimeZone.EndDateTime = _dateTimePickerEndTime.Value;
                // The mask is built as an int and narrowed to short to match WeekdayFlags; if no
                // day is checked it is 0.
                _ndeTimeZone.WeekdayFlags = (short)GetUserSelectedWeekdays();
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                var uiException = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, e);
                if (AppContext.One.ExHandler.Handle(uiException)) throw uiException;
            }
        }
        #endregion
       
        #region Dispose

        /// <summary>
        ///  Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be dispose; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // InitializeComponent never assigns components, so it is null here and the null
                // check skips it.
                if (components != null) components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(NdeTimeZoneProperties));
            this._checkBoxSunday = new System.Windows.Forms.CheckBox();
            this._checkBoxTuesday = new System.Windows.Forms.CheckBox();
            this._checkBoxMonday = new System.Windows.Forms.CheckBox();
            this._checkBoxSaturday = new System.Windows.Forms.CheckBox();
            this._checkBoxFriday = new System.Windows.Forms.CheckBox();
            this._checkBoxThursday = new System.Windows.Forms.CheckBox();
            this._checkBoxWednesday = new System.Windows.Forms.CheckBox();
            this._dateTimePickerStartTime = new System.Windows.Forms.DateTimePicker();
            this._labelStartTime = new System.Windows.Forms.Label();
            this._dateTimePickerEndTime = new System.Windows.Forms.DateTimePicker();
            this._labelEndTime = new System.Windows.Forms.Label();
            this._customValidatorWeekday = new TelmeVan.CustomValidation.CustomValidator();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this._customValidatorEndTime = new TelmeVan.CustomValidation.CustomValidator();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorWeekday)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorEndTime)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._dateTimePickerEndTime);
            this._TabPageMain.Controls.Add(this._labelEndTime);
            this._TabPageMain.Controls.Add(this._dateTimePickerStartTime);
            this._TabPageMain.Controls.Add(this._labelStartTime);
            this._TabPageMain.Controls.Add(this._checkBoxSaturday);
            this._TabPageMain.Controls.Add(this._checkBoxFriday);
            this._TabPageMain.Controls.Add(this._checkBoxThursday);
            this._TabPageMain.Controls.Add(this._checkBoxWednesday);
            this._TabPageMain.Controls.Add(this._checkBoxTuesday);
            this._TabPageMain.Controls.Add(this._checkBoxMonday);
            this._TabPageMain.Controls.Add(this._checkBoxSunday);
            this._TabPageMain.Controls.Add(this.textBox1);
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this.textBox1, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxSunday, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxMonday, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxTuesday, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxWednesday, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxThursday, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxFriday, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxSaturday, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelStartTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._dateTimePickerStartTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelEndTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._dateTimePickerEndTime, 0);
            // 
            // _ButtonCancel
            // 
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            // 
            // _ButtonOK
            // 
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            // 
            // _checkBoxSunday
            // 
            resources.ApplyResources(this._checkBoxSunday, "_checkBoxSunday");
            this._checkBoxSunday.Name = "_checkBoxSunday";
            this._checkBoxSunday.UseVisualStyleBackColor = true;
            // 
            // _checkBoxTuesday
            // 
            resources.ApplyResources(this._checkBoxTuesday, "_checkBoxTuesday");
            this._checkBoxTuesday.Name = "_checkBoxTuesday";
            this._checkBoxTuesday.UseVisualStyleBackColor = true;
            // 
            // _checkBoxMonday
            // 
            resources.ApplyResources(this._checkBoxMonday, "_checkBoxMonday");
            this._checkBoxMonday.Name = "_checkBoxMonday";
            this._checkBoxMonday.UseVisualStyleBackColor = true;
            // 
            // _checkBoxSaturday
            // 
            resources.ApplyResources(this._checkBoxSaturday, "_checkBoxSaturday");
            this._checkBoxSaturday.Name = "_checkBoxSaturday";
            this._checkBoxSaturday.UseVisualStyleBackColor = true;
            // 
            // _checkBoxFriday
            // 
            resources.ApplyResources(this._checkBoxFriday, "_checkBoxFriday");
            this._checkBoxFriday.Name = "_checkBoxFriday";
            this._checkBoxFriday.UseVisualStyleBackColor = true;
            // 
            // _checkBoxThursday
            // 
            resources.ApplyResources(this._checkBoxThursday, "_checkBoxThursday");
            this._checkBoxThursday.Name = "_checkBoxThursday";
            this._checkBoxThursday.UseVisualStyleBackColor = true;
            // 
            // _checkBoxWednesday
            // 
            resources.ApplyResources(this._checkBoxWednesday, "_checkBoxWednesday");
            this._checkBoxWednesday.Name = "_checkBoxWednesday";
            this._checkBoxWednesday.UseVisualStyleBackColor = true;
            // 
            // _dateTimePickerStartTime
            // 
            resources.ApplyResources(this._dateTimePickerStartTime, "_dateTimePickerStartTime");
            this._dateTimePickerStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this._dateTimePickerStartTime.Name = "_dateTimePickerStartTime";
            this._dateTimePickerStartTime.ShowUpDown = true;
            this._dateTimePickerStartTime.Value = new System.DateTime(2015, 9, 23, 8, 0, 0, 0);
            // 
            // _labelStartTime
            // 
            resources.ApplyResources(this._labelStartTime, "_labelStartTime");
            this._labelStartTime.Name = "_labelStartTime";
            // 
            // _dateTimePickerEndTime
            // 
            resources.ApplyResources(this._dateTimePickerEndTime, "_dateTimePickerEndTime");
            this._dateTimePickerEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this._dateTimePickerEndTime.Name = "_dateTimePickerEndTime";
            this._dateTimePickerEndTime.ShowUpDown = true;
            this._dateTimePickerEndTime.Value = new System.DateTime(2015, 9, 23, 17, 0, 0, 0);
            // 
            // _labelEndTime
            // 
            resources.ApplyResources(this._labelEndTime, "_labelEndTime");
            this._labelEndTime.Name = "_labelEndTime";
            // 
            // _customValidatorWeekday
            // 
            this._customValidatorWeekday.ControlToValidate = this.textBox1;
            resources.ApplyResources(this._customValidatorWeekday, "_customValidatorWeekday");
            this._customValidatorWeekday.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorWeekday_Validating);
            // 
            // textBox1
            // 
            this.textBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.textBox1, "textBox1");
            this.textBox1.Name = "textBox1";
            // 
            // _customValidatorEndTime
            // 
            this._customValidatorEndTime.ControlToValidate = this._dateTimePickerEndTime;
            resources.ApplyResources(this._customValidatorEndTime, "_customValidatorEndTime");
            this._customValidatorEndTime.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorEndTime_Validating);
            // 
            // NdeTimeZoneProperties
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "NdeTimeZoneProperties";
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorWeekday)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorEndTime)).EndInit();
            this.ResumeLayout(false);

        }

        private CheckBox _checkBoxSunday;

        private CheckBox _checkBoxTuesday;

        private CheckBox _checkBoxMonday;

        private CheckBox _checkBoxSaturday;

        private CheckBox _checkBoxFriday;

        private CheckBox _checkBoxThursday;

        private CheckBox _checkBoxWednesday;

        private DateTimePicker _dateTimePickerEndTime;

        private Label _labelEndTime;

        private DateTimePicker _dateTimePickerStartTime;

        private Label _labelStartTime;

        private CustomValidator _customValidatorWeekday;

        /// <summary>
        /// The weekday validator targets this borderless text box rather than any check box, so the
        /// check of all seven boxes runs when validation reaches this control.
        /// </summary>
        private TextBox textBox1;
        private CustomValidator _customValidatorEndTime;
        private System.ComponentModel.IContainer components;
        #endregion

        /// <summary>
        /// Show the weekday flags that are set on the current object.
        /// </summary>
        private void LoadCurrentWeekdays()
        {
            // A box is checked exactly when its WeekdayType bit is set in WeekdayFlags; bits
            // outside the seven days have no box and are ignored.
            _checkBoxSunday.Checked     = ((_ndeTimeZone.WeekdayFlags & (int)WeekdayType.Sunday) != 0);
            _checkBoxMonday.Checked     = ((_ndeTimeZone.WeekdayFlags & (int)WeekdayType.Monday) != 0);
            _checkBoxTuesday.Checked    = ((_ndeTimeZone.WeekdayFlags & (int)WeekdayType.Tuesday) != 0);
            _checkBoxWednesday.Checked  = ((_ndeTimeZone.WeekdayFlags & (int)WeekdayType.Wednesday) != 0);
            _checkBoxThursday.Checked   = ((_ndeTimeZone.WeekdayFlags & (int)WeekdayType.Thursday) != 0);
            _checkBoxFriday.Checked     = ((_ndeTimeZone.WeekdayFlags & (int)WeekdayType.Friday) != 0);
            _checkBoxSaturday.Checked   = ((_ndeTimeZone.WeekdayFlags & (int)WeekdayType.Saturday) != 0);            
        }

        /// <summary>
        /// Get the weekdays selected by the user.
        /// </summary>
        private int GetUserSelectedWeekdays()
        {
            // Starts from zero and ORs in the flag of each checked day, so the order of the checks
            // does not matter; with Monday and Friday checked the result is Monday | Friday.
            int weekdayFlags = 0;

            if (_checkBoxSunday.Checked)
            {
                weekdayFlags = weekdayFlags | (int)WeekdayType.Sunday;
            }
            if (_checkBoxMonday.Checked)
            {
                weekdayFlags = weekdayFlags | (int)WeekdayType.Monday;
            }
            if (_checkBoxTuesday.Checked)
            {
                weekdayFlags = weekdayFlags | (int)WeekdayType.Tuesday;
            }
            if (_checkBoxWednesday.Checked)
            {
                weekdayFlags = weekdayFlags | (int)WeekdayType.Wednesday;
            }
            if (_checkBoxThursday.Checked)
            {
                weekdayFlags = weekdayFlags | (int)WeekdayType.Thursday;
            }
            if (_checkBoxFriday.Checked)
            {
                weekdayFlags = weekdayFlags | (int)WeekdayType.Friday;
            }
            if (_checkBoxSaturday.Checked)
            {
                weekdayFlags = weekdayFlags | (int)WeekdayType.Saturday;
            }
            return weekdayFlags;
        }

        private void _customValidatorWeekday_Validating(object sender, TelmeVan.CustomValidation.CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // The input is assumed valid and turned invalid only when all seven boxes are
                // unchecked.
                e.Valid = true;
                if ((!(_checkBoxSunday.Checked))
                    && (!(_checkBoxMonday.Checked))
                    && (!(_checkBoxTuesday.Checked))
                    && (!(_checkBoxWednesday.Checked))
                    && (!(_checkBoxThursday.Checked))
                    && (!(_checkBoxFriday.Checked))
                    && (!(_checkBoxSaturday.Checked)))
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                // If an exception occurs, e.Valid keeps its last assigned value, and the error is
                // also reported through the page's validation-error handling.
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        private void _customValidatorEndTime_Validating(object sender, TelmeVan.CustomValidation.CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                // Only times of day are compared, so the date parts of the two pickers have no
                // effect. Start 08:00 with end 17:00 passes, and equal times pass. Start 18:00
                // with end 09:00 fails, so a range that crosses midnight cannot be entered.
                if (_dateTimePickerStartTime.Value.TimeOfDay > _dateTimePickerEndTime.Value.TimeOfDay)
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                // As in the weekday validator, a failure goes to the application handler and then
                // to the page's validation-error handling.
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }
    }
}
