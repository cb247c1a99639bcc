/*
 * Edits one TimeInterval object in a properties dialog. LoadControls copies its name, description,
 * start and end times, enable flag and day mask into the controls, and GetControls writes them
 * back. The day mask appears as two groups of seven check boxes, standard and user-defined flags,
 * whose captions and bit values come from a lookup table. Each box keeps its bit in Tag, and the
 * checked bits are ORed back into a mask on save. Two radio buttons choose between a time range
 * and no time, and validators check the range only in the first mode. Errors go to
 * AppContext.One.ExHandler, whose result decides whether they are rethrown.
 */
using System;
using System.Data;
using System.Windows.Forms;

using TelmeVan;
using TelmeVan.Data;
using TelmeVan.Security;
using TelmeVan.Extensions;
using TelmeVan.CustomValidation;

using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
   /// <summary>
   /// Overrides LoadControls and GetControls of PropertiesBase and reuses base-class controls such
   /// as _TextBoxName, _TextBoxDescription, _ToolTip and _TabPageMain.
   /// </summary>
   public class TimeZoneIntervalProperties: PropertiesBase
   {
      #region Instance Data

      /// <summary>
      /// Holds the same object stored in _AccessObject, typed as TimeInterval; GetControls writes
      /// the edited values straight into it, so the caller's instance changes.
      /// </summary>
      private TimeInterval _TimeInterval;
      private System.ComponentModel.IContainer components;
      private System.Windows.Forms.CheckBox _CheckBoxEnable;
      private System.Windows.Forms.CheckBox _CheckBoxHoliday6;
      private System.Windows.Forms.CheckBox _CheckBoxHoliday7;
      private System.Windows.Forms.CheckBox _CheckBoxHoliday5;
      private System.Windows.Forms.CheckBox _CheckBoxHoliday4;
      private System.Windows.Forms.CheckBox _CheckBoxHoliday3;
      private System.Windows.Forms.CheckBox _CheckBoxHoliday2;
      private System.Windows.Forms.CheckBox _CheckBoxHoliday1;
      private System.Windows.Forms.CheckBox _CheckBoxDay7;
      private System.Windows.Forms.CheckBox _CheckBoxDay6;
      private System.Windows.Forms.CheckBox _CheckBoxDay5;
      private System.Windows.Forms.CheckBox _CheckBoxDay4;
      private System.Windows.Forms.CheckBox _CheckBoxDay3;
      private System.Windows.Forms.CheckBox _CheckBoxDay2;
      private System.Windows.Forms.CheckBox _CheckBoxDay1;
      private System.Windows.Forms.Label _LabelEndTime;
      /// <summary>
      /// Each validator is bound to one time picker through ControlToValidate in
      /// InitializeComponent, and both apply the same end-after-start rule.
      /// </summary>
      private TelmeVan.CustomValidation.CustomValidator _CustomValidatorStartTime;
      private TelmeVan.CustomValidation.CustomValidator _CustomValidatorEndTime;
      private System.Windows.Forms.GroupBox _GroupBoxDay;
      private System.Windows.Forms.GroupBox _GroupBoxHoliday;
      /// <summary>
      /// Both radio buttons sit on _TabPageMain, so checking one unchecks the other and raises
      /// CheckedChanged on the time-range button.
      /// </summary>
      private System.Windows.Forms.RadioButton _RadioButtonNoTime;
      private System.Windows.Forms.RadioButton _RadioButtonSpecifyTime;
      private System.Windows.Forms.DateTimePicker _TimePickerEnd;
      private System.Windows.Forms.DateTimePicker _TimePickerStart;
      /// <summary>
      /// HelpNamespace is set in the constructors rather than the designer, because it depends on
      /// the runtime UI culture.
      /// </summary>
      private System.Windows.Forms.HelpProvider helpProvider1;
      private System.Windows.Forms.Label _LabelStartTime;
      #endregion

      #region Constructor & Destructor

      [System.ComponentModel.Localizable(false)]
      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "TelmeVan.AccessUI.TimeZoneIntervalProperties.#.ctor(TelmeVan.Access.TimeInterval)")]
      public TimeZoneIntervalProperties(TimeInterval timeInterval)
      {
         // Must run before HelpNamespace is set, because helpProvider1 is created inside
         // InitializeComponent.
         InitializeComponent();

         _AccessObject = timeInterval;
         _TimeInterval = timeInterval;

         // Builds a culture-specific help path: with UI culture de-DE it becomes
         // StartupPath\de-DE\IDentiHelp.chm.
         helpProvider1.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
      }

      [System.ComponentModel.Localizable(false)]
      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "TelmeVan.AccessUI.TimeZoneIntervalProperties.#.ctor(TelmeVan.Access.TimeInterval,System.Boolean)")]
      public TimeZoneIntervalProperties(TimeInterval timeInterval, bool isEditMode )
      {
         InitializeComponent();

         _AccessObject = timeInterval;
         _TimeInterval = timeInterval;

         helpProvider1.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";

         // Same setup as the other constructor, plus IsEditMode passed to the base property after
         // the controls exist.
         IsEditMode = isEditMode;
      }
      #endregion

      #region Methods

      protected override void LoadControls()
      {
         try
         {
            // Format is Custom in InitializeComponent, so the culture's short time pattern
            // controls the display; with en-US the pickers show "h:mm tt" and hide the date part.
            _TimePickerStart.CustomFormat = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortTimePattern;
            _TimePickerEnd.CustomFormat = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortTimePattern;

            //order of load of controls 
            //	- text boxes
            _TextBoxName.Text = _TimeInterval.Name;
            _TextBoxDescription.Text = _TimeInterval.Description;

            // DateTimePicker rejects values outside its MinDate/MaxDate; such an exception falls
            // into the general catch and becomes an AccessUIException.
            _TimePickerStart.Value = _TimeInterval.StartTime;
            _TimePickerEnd.Value = _TimeInterval.EndTime;

            _CheckBoxEnable.Checked = _TimeInterval.Enable;

            // Equal start and end times mark the no-time mode, since GetControls stores both
            // pickers as DefaultNoTimeDateTime in that mode. Checking NoTime unchecks SpecifyTime,
            // whose handler disables the pickers and overwrites both with DefaultNoTimeDateTime.
            // If the times differ, SpecifyTime stays checked from its designer default.
            if (_TimePickerStart.Value == _TimePickerEnd.Value)
            {
               _RadioButtonNoTime.Checked = true;
            }

            // Both loaders read _TimeInterval.DayMask directly, so they can run in either order.
            // Each has its own catch, so a failure in one does not skip the other.
            LoadWeekDayFlags();
            LoadHolidayFlags();
         }
         catch (IDDataException ex)
         {
            if (AppContext.One.ExHandler.Handle(ex))
            {
               // A bare throw rethrows the original IDDataException with its stack trace, but only
               // when the handler asks for it.
               throw;
            }
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();

            // Any other failure is traced and wrapped with the property-load message before the
            // handler sees it.
            AccessUIException exception = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
            if (AppContext.One.ExHandler.Handle(exception))
            {
               throw exception;
            }
         }
      }

      protected override void GetControls()
      {
         try
         {
            //order of read of controls
            // - text boxes 

            _TimeInterval.Name = _TextBoxName.Text.Trim();
            // Name and description are trimmed, so "  Night  " is stored as "Night".
            _TimeInterval.Description = _TextBoxDescription.Text.Trim();

            // Both times are saved whatever mode is selected. In no-time mode they are equal,
            // which is how LoadControls recognises that mode later.
            _TimeInterval.StartTime = _TimePickerStart.Value;
            _TimeInterval.EndTime = _TimePickerEnd.Value;
            // The mask is rebuilt only from the fourteen boxes, so any bit of the old DayMask that
            // no box carries is not kept.
            _TimeInterval.DayMask = ReadDayMaskFromDialog();

            _TimeInterval.Enable = _CheckBoxEnable.Checked;
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();

            AccessUIException exception = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
            if (AppContext.One.ExHandler.Handle(exception))
            {
               throw exception;
            }
         }
      }

      private void LoadWeekDayFlags()
      {
         try
         {
            // Reads the standard day flags through the ID_DayFlagRead lookup and maps the first
            // seven rows, in table order, to Day1..Day7. Fewer than seven rows raise
            // IndexOutOfRangeException and become a ReadDataException, and boxes filled before
            // that keep their values. Extra rows are ignored.
            DataTable tab = Lookup.GetDataTableLookup("ID_DayFlagRead", "@UsrDefined", DayFlag.Standard);

            // load weekday dayflags (7 days)
            int i = 0;
            DataRow row;

            row = tab.Rows[i++];
            _CheckBoxDay1.Text = row["Name"].ToString();
            // Keeps the raw DayFlag value on the box so ReadDayMaskFromDialog can recover the bit
            // without another lookup.
            _CheckBoxDay1.Tag = row["DayFlag"];
            // Example: DayMask 5 (binary 101) and a row flag of 4 give 5 & 4 = 4 > 0, so the box
            // is checked; a flag of 2 gives 0 and leaves it unchecked.
            _CheckBoxDay1.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxDay2.Text = row["Name"].ToString();
            _CheckBoxDay2.Tag = row["DayFlag"];
            _CheckBoxDay2.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxDay3.Text = row["Name"].ToString();
            _CheckBoxDay3.Tag = row["DayFlag"];
            _CheckBoxDay3.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxDay4.Text = row["Name"].ToString();
            _CheckBoxDay4.Tag = row["DayFlag"];
            _CheckBoxDay4.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxDay5.Text = row["Name"].ToString();
            _CheckBoxDay5.Tag = row["DayFlag"];
            _CheckBoxDay5.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxDay6.Text = row["Name"].ToString();
            _CheckBoxDay6.Tag = row["DayFlag"];
            _CheckBoxDay6.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxDay7.Text = row["Name"].ToString();
            _CheckBoxDay7.Tag = row["DayFlag"];
            _CheckBoxDay7.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            // The wrapper carries this class's runtime type name as context for the read failure.
            ReadDataException exception = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, this.GetType().Name);
            if (AppContext.One.ExHandler.Handle(exception))
            {
               throw exception;
            }
         }
      }

      private void LoadHolidayFlags()
      {
         try
         {
            // Same lookup with the UserDefined parameter, filling the seven holiday boxes in row
            // order under the same seven-row requirement.
            DataTable tab = Lookup.GetDataTableLookup("ID_DayFlagRead", "@UsrDefined", DayFlag.UserDefined);

            // load holiday dayflags (7 days, user definable)
            int i = 0;
            DataRow row;

            row = tab.Rows[i++];
            _CheckBoxHoliday1.Text = row["Name"].ToString();
            _CheckBoxHoliday1.Tag = row["DayFlag"];
            _CheckBoxHoliday1.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxHoliday2.Text = row["Name"].ToString();
            _CheckBoxHoliday2.Tag = row["DayFlag"];
            _CheckBoxHoliday2.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxHoliday3.Text = row["Name"].ToString();
            _CheckBoxHoliday3.Tag = row["DayFlag"];
            _CheckBoxHoliday3.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxHoliday4.Text = row["Name"].ToString();
            _CheckBoxHoliday4.Tag = row["DayFlag"];
            _CheckBoxHoliday4.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxHoliday5.Text = row["Name"].ToString();
            _CheckBoxHoliday5.Tag = row["DayFlag"];
            _CheckBoxHoliday5.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxHoliday6.Text = row["Name"].ToString();
            _CheckBoxHoliday6.Tag = row["DayFlag"];
            _CheckBoxHoliday6.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;

            row = tab.Rows[i++];
            _CheckBoxHoliday7.Text = row["Name"].ToString();
            _CheckBoxHoliday7.Tag = row["DayFlag"];
            _CheckBoxHoliday7.Checked = (_TimeInterval.DayMask & Convert.ToInt32(row["DayFlag"])) > 0;
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            ReadDataException exception = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, this.GetType().Name);
            if (AppContext.One.ExHandler.Handle(exception))
            {
               throw exception;
            }
         }
      }

      /// <summary>
      /// ORs together the Tag flags of all checked boxes, e.g. checked tags 1, 4 and 128 give 1 | 4
      /// | 128 = 133. A checked box whose Tag was never set adds 0, because Convert.ToInt32(null)
      /// returns 0.
      /// </summary>
      private int ReadDayMaskFromDialog()
      {
         int dayMask = 0;

         if (_CheckBoxDay1.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxDay1.Tag);
         if (_CheckBoxDay2.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxDay2.Tag);
         if (_CheckBoxDay3.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxDay3.Tag);
         if (_CheckBoxDay4.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxDay4.Tag);
         if (_CheckBoxDay5.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxDay5.Tag);
         if (_CheckBoxDay6.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxDay6.Tag);
         if (_CheckBoxDay7.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxDay7.Tag);

         if (_CheckBoxHoliday1.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxHoliday1.Tag);
         if (_CheckBoxHoliday2.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxHoliday2.Tag);
         if (_CheckBoxHoliday3.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxHoliday3.Tag);
         if (_CheckBoxHoliday4.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxHoliday4.Tag);
         if (_CheckBoxHoliday5.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxHoliday5.Tag);
         if (_CheckBoxHoliday6.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxHoliday6.Tag);
         if (_CheckBoxHoliday7.Checked) 
            dayMask |= Convert.ToInt32(_CheckBoxHoliday7.Tag);

         return dayMask;
      }

      #endregion

      #region Overrides

      #region Windows Form Designer generated code

      /// <summary>
      /// Disposes designer components only when called from Dispose() rather than a finalizer, then
      /// lets the base release its own resources.
      /// </summary>
      protected override void Dispose( bool disposing )
      {
         if( disposing )
         {
            if (components != null)
            {
               components.Dispose();
            }
         }
         base.Dispose( disposing );
      }
      #endregion


      #endregion

      #region Event Handlers

      /// <summary>
      /// Runs on every change of the time-range button, including the one LoadControls triggers.
      /// Choosing a time range resets both pickers to the default start and end and drops any
      /// earlier values. Choosing no time disables them and sets both to the same no-time value.
      /// </summary>
      private void _RadioButtonSpecifyTime_CheckedChanged(object sender, EventArgs e)
      {
         try
         {
            if (_RadioButtonSpecifyTime.Checked == true)
            {
               _TimePickerStart.Enabled = true;
               _TimePickerEnd.Enabled = true;
               _TimePickerStart.Value = Constant.DefaultStartTimeDateTime;
               _TimePickerEnd.Value = Constant.DefaultEndTimeDateTime;
            }
            else
            {	
               _TimePickerStart.Enabled = false;
               _TimePickerEnd.Enabled = false;	
               _TimePickerStart.Value = Constant.DefaultNoTimeDateTime;
               _TimePickerEnd.Value = Constant.DefaultNoTimeDateTime;
            }
         }
         catch (Exception e2)
         {
            // The handler's return value is ignored here; the base-class
            // HandlePropertiesDialogError then deals with the dialog.
            AppContext.One.ExHandler.Handle(e2);
            HandlePropertiesDialogError();
         }
      }

      private void _CustomValidatorStartTime_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
      {
         try
         {
            // Starts invalid, so an exception thrown during the check leaves the field failing
            // validation.
            e.Valid = false;
            if (_RadioButtonSpecifyTime.Checked == true)
            {
               DateTime startTime = _TimePickerStart.Value;
               DateTime endTime = _TimePickerEnd.Value;

                  // End must be strictly later than start: 08:00 to 08:00 fails. The full DateTime
                  // values are compared, so a hidden date part also counts.
                  if (endTime > startTime)
                 {
                     e.Valid = true;
                 }
            }
            else
            {
               e.Valid = true;
            }
         }
         catch (Exception e2)
         {
            AppContext.One.ExHandler.Handle(e2);
            HandleValidationDialogError();
         }
      }

      private void _CustomValidatorEndTime_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
      {
         try
         {
            // Repeats the start validator's rule, so a bad range flags both pickers.
            e.Valid = false;
            if (_RadioButtonSpecifyTime.Checked == true)
            {
               DateTime startTime = _TimePickerStart.Value;
               DateTime endTime = _TimePickerEnd.Value;

               if (endTime > startTime)
                  {
                  e.Valid = true;
                  }
            }	
            else
            {
               e.Valid = true;
            }
         }
         catch (Exception e2)
         {
            AppContext.One.ExHandler.Handle(e2);
            HandleValidationDialogError();
         }
      }


      #endregion

      /// <summary>
      /// Designer code that creates the controls, applies localized resources and help settings
      /// (including to base-class controls), and binds each validator to its picker. It also wires
      /// the Validating and CheckedChanged handlers and checks the time-range button by default.
      /// Layout is suspended during setup and resumed at the end.
      /// </summary>
      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "System.Windows.Forms.CheckBox.set_Name(System.String)", Scope = "member", Target = "TelmeVan.AccessUI.TimeZoneIntervalProperties.#InitializeComponent()")]
      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "System.Windows.Forms.DateTimePicker.set_Format(System.Windows.Forms.DateTimePickerFormat)", Scope = "member", Target = "TelmeVan.AccessUI.TimeZoneIntervalProperties.#InitializeComponent()")]
      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "System.Windows.Forms.DateTimePicker.set_Name(System.String)", Scope = "member", Target = "TelmeVan.AccessUI.TimeZoneIntervalProperties.#InitializeComponent()")]
      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "System.Windows.Forms.RadioButton.set_Name(System.String)", Scope = "member", Target = "TelmeVan.AccessUI.TimeZoneIntervalProperties.#InitializeComponent()")]
      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TimeZoneIntervalProperties));
         this._CheckBoxHoliday6 = new System.Windows.Forms.CheckBox();
         this._CheckBoxHoliday7 = new System.Windows.Forms.CheckBox();
         this._CheckBoxHoliday5 = new System.Windows.Forms.CheckBox();
         this._CheckBoxHoliday4 = new System.Windows.Forms.CheckBox();
         this._CheckBoxHoliday3 = new System.Windows.Forms.CheckBox();
         this._CheckBoxHoliday2 = new System.Windows.Forms.CheckBox();
         this._CheckBoxHoliday1 = new System.Windows.Forms.CheckBox();
         this._CheckBoxDay7 = new System.Windows.Forms.CheckBox();
         this._CheckBoxDay6 = new System.Windows.Forms.CheckBox();
         this._CheckBoxDay5 = new System.Windows.Forms.CheckBox();
         this._CheckBoxDay4 = new System.Windows.Forms.CheckBox();
         this._CheckBoxDay3 = new System.Windows.Forms.CheckBox();
         this._CheckBoxDay2 = new System.Windows.Forms.CheckBox();
         this._CheckBoxDay1 = new System.Windows.Forms.CheckBox();
         this._LabelEndTime = new System.Windows.Forms.Label();
         this._LabelStartTime = new System.Windows.Forms.Label();
         this._CheckBoxEnable = new System.Windows.Forms.CheckBox();
         this._CustomValidatorStartTime = new TelmeVan.CustomValidation.CustomValidator();
         this._TimePickerStart = new System.Windows.Forms.DateTimePicker();
         this._CustomValidatorEndTime = new TelmeVan.CustomValidation.CustomValidator();
         this._TimePickerEnd = new System.Windows.Forms.DateTimePicker();
         this._GroupBoxDay = new System.Windows.Forms.GroupBox();
         this._GroupBoxHoliday = new System.Windows.Forms.GroupBox();
         this._RadioButtonNoTime = new System.Windows.Forms.RadioButton();
         this._RadioButtonSpecifyTime = new System.Windows.Forms.RadioButton();
         this.helpProvider1 = new System.Windows.Forms.HelpProvider();
         this._TabControlProperties.SuspendLayout();
         this._TabPageMain.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorStartTime)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorEndTime)).BeginInit();
         this._GroupBoxDay.SuspendLayout();
         this._GroupBoxHoliday.SuspendLayout();
         this.SuspendLayout();
         // 
         // _TabControlProperties
         // 
         this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
         this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
         resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
         // 
         // _TabPageMain
         // 
         this._TabPageMain.Controls.Add(this._RadioButtonNoTime);
         this._TabPageMain.Controls.Add(this._TimePickerEnd);
         this._TabPageMain.Controls.Add(this._RadioButtonSpecifyTime);
         this._TabPageMain.Controls.Add(this._TimePickerStart);
         this._TabPageMain.Controls.Add(this._GroupBoxDay);
         this._TabPageMain.Controls.Add(this._GroupBoxHoliday);
         this._TabPageMain.Controls.Add(this._CheckBoxEnable);
         this._TabPageMain.Controls.Add(this._LabelEndTime);
         this._TabPageMain.Controls.Add(this._LabelStartTime);
         resources.ApplyResources(this._TabPageMain, "_TabPageMain");
         this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
         this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
         this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
         this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
         this._TabPageMain.Controls.SetChildIndex(this._LabelStartTime, 0);
         this._TabPageMain.Controls.SetChildIndex(this._LabelEndTime, 0);
         this._TabPageMain.Controls.SetChildIndex(this._CheckBoxEnable, 0);
         this._TabPageMain.Controls.SetChildIndex(this._GroupBoxHoliday, 0);
         this._TabPageMain.Controls.SetChildIndex(this._GroupBoxDay, 0);
         this._TabPageMain.Controls.SetChildIndex(this._TimePickerStart, 0);
         this._TabPageMain.Controls.SetChildIndex(this._RadioButtonSpecifyTime, 0);
         this._TabPageMain.Controls.SetChildIndex(this._TimePickerEnd, 0);
         this._TabPageMain.Controls.SetChildIndex(this._RadioButtonNoTime, 0);
         // 
         // _TextBoxDescription
         // 
         this.helpProvider1.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
         this.helpProvider1.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
         // 
         // _TextBoxName
         // 
         this.helpProvider1.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
         this.helpProvider1.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
         // 
         // _LabelImage
         // 
         this.helpProvider1.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
         this.helpProvider1.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
         // 
         // _LabelInstructions
         // 
         this.helpProvider1.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
         this.helpProvider1.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
         resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
         // 
         // _ButtonCancel
         // 
         this.helpProvider1.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
         resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
         this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
         // 
         // _ButtonOK
         // 
         this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
         resources.ApplyResources(this._ButtonOK, "_ButtonOK");
         this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
         // 
         // _LabelDescription
         // 
         this.helpProvider1.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
         this.helpProvider1.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
         // 
         // _LabelName
         // 
         this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
         this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
         // 
         // _CheckBoxHoliday6
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxHoliday6, resources.GetString("_CheckBoxHoliday6.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxHoliday6, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxHoliday6.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxHoliday6, "_CheckBoxHoliday6");
         this._CheckBoxHoliday6.Name = "_CheckBoxHoliday6";
         this.helpProvider1.SetShowHelp(this._CheckBoxHoliday6, ((bool)(resources.GetObject("_CheckBoxHoliday6.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxHoliday6, resources.GetString("_CheckBoxHoliday6.ToolTip"));
         // 
         // _CheckBoxHoliday7
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxHoliday7, resources.GetString("_CheckBoxHoliday7.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxHoliday7, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxHoliday7.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxHoliday7, "_CheckBoxHoliday7");
         this._CheckBoxHoliday7.Name = "_CheckBoxHoliday7";
         this.helpProvider1.SetShowHelp(this._CheckBoxHoliday7, ((bool)(resources.GetObject("_CheckBoxHoliday7.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxHoliday7, resources.GetString("_CheckBoxHoliday7.ToolTip"));
         // 
         // _CheckBoxHoliday5
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxHoliday5, resources.GetString("_CheckBoxHoliday5.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxHoliday5, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxHoliday5.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxHoliday5, "_CheckBoxHoliday5");
         this._CheckBoxHoliday5.Name = "_CheckBoxHoliday5";
         this.helpProvider1.SetShowHelp(this._CheckBoxHoliday5, ((bool)(resources.GetObject("_CheckBoxHoliday5.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxHoliday5, resources.GetString("_CheckBoxHoliday5.ToolTip"));
         // 
         // _CheckBoxHoliday4
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxHoliday4, resources.GetString("_CheckBoxHoliday4.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxHoliday4, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxHoliday4.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxHoliday4, "_CheckBoxHoliday4");
         this._CheckBoxHoliday4.Name = "_CheckBoxHoliday4";
         this.helpProvider1.SetShowHelp(this._CheckBoxHoliday4, ((bool)(resources.GetObject("_CheckBoxHoliday4.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxHoliday4, resources.GetString("_CheckBoxHoliday4.ToolTip"));
         // 
         // _CheckBoxHoliday3
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxHoliday3, resources.GetString("_CheckBoxHoliday3.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxHoliday3, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxHoliday3.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxHoliday3, "_CheckBoxHoliday3");
         this._CheckBoxHoliday3.Name = "_CheckBoxHoliday3";
         this.helpProvider1.SetShowHelp(this._CheckBoxHoliday3, ((bool)(resources.GetObject("_CheckBoxHoliday3.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxHoliday3, resources.GetString("_CheckBoxHoliday3.ToolTip"));
         // 
         // _CheckBoxHoliday2
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxHoliday2, resources.GetString("_CheckBoxHoliday2.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxHoliday2, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxHoliday2.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxHoliday2, "_CheckBoxHoliday2");
         this._CheckBoxHoliday2.Name = "_CheckBoxHoliday2";
         this.helpProvider1.SetShowHelp(this._CheckBoxHoliday2, ((bool)(resources.GetObject("_CheckBoxHoliday2.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxHoliday2, resources.GetString("_CheckBoxHoliday2.ToolTip"));
         // 
         // _CheckBoxHoliday1
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxHoliday1, resources.GetString("_CheckBoxHoliday1.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxHoliday1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxHoliday1.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxHoliday1, "_CheckBoxHoliday1");
         this._CheckBoxHoliday1.Name = "_CheckBoxHoliday1";
         this.helpProvider1.SetShowHelp(this._CheckBoxHoliday1, ((bool)(resources.GetObject("_CheckBoxHoliday1.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxHoliday1, resources.GetString("_CheckBoxHoliday1.ToolTip"));
         // 
         // _CheckBoxDay7
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxDay7, resources.GetString("_CheckBoxDay7.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxDay7, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxDay7.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxDay7, "_CheckBoxDay7");
         this._CheckBoxDay7.Name = "_CheckBoxDay7";
         this.helpProvider1.SetShowHelp(this._CheckBoxDay7, ((bool)(resources.GetObject("_CheckBoxDay7.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxDay7, resources.GetString("_CheckBoxDay7.ToolTip"));
         // 
         // _CheckBoxDay6
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxDay6, resources.GetString("_CheckBoxDay6.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxDay6, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxDay6.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxDay6, "_CheckBoxDay6");
         this._CheckBoxDay6.Name = "_CheckBoxDay6";
         this.helpProvider1.SetShowHelp(this._CheckBoxDay6, ((bool)(resources.GetObject("_CheckBoxDay6.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxDay6, resources.GetString("_CheckBoxDay6.ToolTip"));
         // 
         // _CheckBoxDay5
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxDay5, resources.GetString("_CheckBoxDay5.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxDay5, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxDay5.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxDay5, "_CheckBoxDay5");
         this._CheckBoxDay5.Name = "_CheckBoxDay5";
         this.helpProvider1.SetShowHelp(this._CheckBoxDay5, ((bool)(resources.GetObject("_CheckBoxDay5.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxDay5, resources.GetString("_CheckBoxDay5.ToolTip"));
         // 
         // _CheckBoxDay4
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxDay4, resources.GetString("_CheckBoxDay4.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxDay4, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxDay4.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxDay4, "_CheckBoxDay4");
         this._CheckBoxDay4.Name = "_CheckBoxDay4";
         this.helpProvider1.SetShowHelp(this._CheckBoxDay4, ((bool)(resources.GetObject("_CheckBoxDay4.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxDay4, resources.GetString("_CheckBoxDay4.ToolTip"));
         // 
         // _CheckBoxDay3
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxDay3, resources.GetString("_CheckBoxDay3.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxDay3, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxDay3.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxDay3, "_CheckBoxDay3");
         this._CheckBoxDay3.Name = "_CheckBoxDay3";
         this.helpProvider1.SetShowHelp(this._CheckBoxDay3, ((bool)(resources.GetObject("_CheckBoxDay3.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxDay3, resources.GetString("_CheckBoxDay3.ToolTip"));
         // 
         // _CheckBoxDay2
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxDay2, resources.GetString("_CheckBoxDay2.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxDay2, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxDay2.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxDay2, "_CheckBoxDay2");
         this._CheckBoxDay2.Name = "_CheckBoxDay2";
         this.helpProvider1.SetShowHelp(this._CheckBoxDay2, ((bool)(resources.GetObject("_CheckBoxDay2.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxDay2, resources.GetString("_CheckBoxDay2.ToolTip"));
         // 
         // _CheckBoxDay1
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxDay1, resources.GetString("_CheckBoxDay1.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxDay1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxDay1.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxDay1, "_CheckBoxDay1");
         this._CheckBoxDay1.Name = "_CheckBoxDay1";
         this.helpProvider1.SetShowHelp(this._CheckBoxDay1, ((bool)(resources.GetObject("_CheckBoxDay1.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxDay1, resources.GetString("_CheckBoxDay1.ToolTip"));
         // 
         // _LabelEndTime
         // 
         this.helpProvider1.SetHelpKeyword(this._LabelEndTime, resources.GetString("_LabelEndTime.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._LabelEndTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelEndTime.HelpNavigator"))));
         resources.ApplyResources(this._LabelEndTime, "_LabelEndTime");
         this._LabelEndTime.Name = "_LabelEndTime";
         this.helpProvider1.SetShowHelp(this._LabelEndTime, ((bool)(resources.GetObject("_LabelEndTime.ShowHelp"))));
         // 
         // _LabelStartTime
         // 
         this.helpProvider1.SetHelpKeyword(this._LabelStartTime, resources.GetString("_LabelStartTime.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._LabelStartTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelStartTime.HelpNavigator"))));
         resources.ApplyResources(this._LabelStartTime, "_LabelStartTime");
         this._LabelStartTime.Name = "_LabelStartTime";
         this.helpProvider1.SetShowHelp(this._LabelStartTime, ((bool)(resources.GetObject("_LabelStartTime.ShowHelp"))));
         // 
         // _CheckBoxEnable
         // 
         this.helpProvider1.SetHelpKeyword(this._CheckBoxEnable, resources.GetString("_CheckBoxEnable.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._CheckBoxEnable, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxEnable.HelpNavigator"))));
         resources.ApplyResources(this._CheckBoxEnable, "_CheckBoxEnable");
         this._CheckBoxEnable.Name = "_CheckBoxEnable";
         this.helpProvider1.SetShowHelp(this._CheckBoxEnable, ((bool)(resources.GetObject("_CheckBoxEnable.ShowHelp"))));
         this._ToolTip.SetToolTip(this._CheckBoxEnable, resources.GetString("_CheckBoxEnable.ToolTip"));
         // 
         // _CustomValidatorStartTime
         // 
         this._CustomValidatorStartTime.ControlToValidate = this._TimePickerStart;
         resources.ApplyResources(this._CustomValidatorStartTime, "_CustomValidatorStartTime");
         this._CustomValidatorStartTime.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorStartTime_Validating);
         // 
         // _TimePickerStart
         // 
         resources.ApplyResources(this._TimePickerStart, "_TimePickerStart");
         this._TimePickerStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
         this.helpProvider1.SetHelpKeyword(this._TimePickerStart, resources.GetString("_TimePickerStart.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._TimePickerStart, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TimePickerStart.HelpNavigator"))));
         this._TimePickerStart.Name = "_TimePickerStart";
         this.helpProvider1.SetShowHelp(this._TimePickerStart, ((bool)(resources.GetObject("_TimePickerStart.ShowHelp"))));
         this._TimePickerStart.ShowUpDown = true;
         this._ToolTip.SetToolTip(this._TimePickerStart, resources.GetString("_TimePickerStart.ToolTip"));
         // 
         // _CustomValidatorEndTime
         // 
         this._CustomValidatorEndTime.ControlToValidate = this._TimePickerEnd;
         resources.ApplyResources(this._CustomValidatorEndTime, "_CustomValidatorEndTime");
         this._CustomValidatorEndTime.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorEndTime_Validating);
         // 
         // _TimePickerEnd
         // 
         resources.ApplyResources(this._TimePickerEnd, "_TimePickerEnd");
         this._TimePickerEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
         this.helpProvider1.SetHelpKeyword(this._TimePickerEnd, resources.GetString("_TimePickerEnd.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._TimePickerEnd, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TimePickerEnd.HelpNavigator"))));
         this._TimePickerEnd.Name = "_TimePickerEnd";
         this.helpProvider1.SetShowHelp(this._TimePickerEnd, ((bool)(resources.GetObject("_TimePickerEnd.ShowHelp"))));
         this._TimePickerEnd.ShowUpDown = true;
         this._ToolTip.SetToolTip(this._TimePickerEnd, resources.GetString("_TimePickerEnd.ToolTip"));
         // 
         // _GroupBoxDay
         // 
         this._GroupBoxDay.Controls.Add(this._CheckBoxDay1);
         this._GroupBoxDay.Controls.Add(this._CheckBoxDay2);
         this._GroupBoxDay.Controls.Add(this._CheckBoxDay3);
         this._GroupBoxDay.Controls.Add(this._CheckBoxDay4);
         this._GroupBoxDay.Controls.Add(this._CheckBoxDay5);
         this._GroupBoxDay.Controls.Add(this._CheckBoxDay6);
         this._GroupBoxDay.Controls.Add(this._CheckBoxDay7);
         resources.ApplyResources(this._GroupBoxDay, "_GroupBoxDay");
         this._GroupBoxDay.Name = "_GroupBoxDay";
         this._GroupBoxDay.TabStop = false;
         // 
         // _GroupBoxHoliday
         // 
         this._GroupBoxHoliday.Controls.Add(this._CheckBoxHoliday1);
         this._GroupBoxHoliday.Controls.Add(this._CheckBoxHoliday2);
         this._GroupBoxHoliday.Controls.Add(this._CheckBoxHoliday3);
         this._GroupBoxHoliday.Controls.Add(this._CheckBoxHoliday6);
         this._GroupBoxHoliday.Controls.Add(this._CheckBoxHoliday4);
         this._GroupBoxHoliday.Controls.Add(this._CheckBoxHoliday7);
         this._GroupBoxHoliday.Controls.Add(this._CheckBoxHoliday5);
         resources.ApplyResources(this._GroupBoxHoliday, "_GroupBoxHoliday");
         this._GroupBoxHoliday.Name = "_GroupBoxHoliday";
         this._GroupBoxHoliday.TabStop = false;
         // 
         // _RadioButtonNoTime
         // 
         resources.ApplyResources(this._RadioButtonNoTime, "_RadioButtonNoTime");
         this.helpProvider1.SetHelpKeyword(this._RadioButtonNoTime, resources.GetString("_RadioButtonNoTime.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._RadioButtonNoTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonNoTime.HelpNavigator"))));
         this._RadioButtonNoTime.Name = "_RadioButtonNoTime";
         this.helpProvider1.SetShowHelp(this._RadioButtonNoTime, ((bool)(resources.GetObject("_RadioButtonNoTime.ShowHelp"))));
         this._ToolTip.SetToolTip(this._RadioButtonNoTime, resources.GetString("_RadioButtonNoTime.ToolTip"));
         this._RadioButtonNoTime.UseVisualStyleBackColor = true;
         // 
         // _RadioButtonSpecifyTime
         // 
         resources.ApplyResources(this._RadioButtonSpecifyTime, "_RadioButtonSpecifyTime");
         this._RadioButtonSpecifyTime.Checked = true;
         this.helpProvider1.SetHelpKeyword(this._RadioButtonSpecifyTime, resources.GetString("_RadioButtonSpecifyTime.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this._RadioButtonSpecifyTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonSpecifyTime.HelpNavigator"))));
         this._RadioButtonSpecifyTime.Name = "_RadioButtonSpecifyTime";
         this.helpProvider1.SetShowHelp(this._RadioButtonSpecifyTime, ((bool)(resources.GetObject("_RadioButtonSpecifyTime.ShowHelp"))));
         this._RadioButtonSpecifyTime.TabStop = true;
         this._ToolTip.SetToolTip(this._RadioButtonSpecifyTime, resources.GetString("_RadioButtonSpecifyTime.ToolTip"));
         this._RadioButtonSpecifyTime.UseVisualStyleBackColor = true;
         this._RadioButtonSpecifyTime.CheckedChanged += new System.EventHandler(this._RadioButtonSpecifyTime_CheckedChanged);
         // 
         // TimeZoneIntervalProperties
         // 
         resources.ApplyResources(this, "$this");
         this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
         this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
         this.Name = "TimeZoneIntervalProperties";
         this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
         this._TabControlProperties.ResumeLayout(false);
         this._TabPageMain.ResumeLayout(false);
         this._TabPageMain.PerformLayout();
         ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorStartTime)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorEndTime)).EndInit();
         this._GroupBoxDay.ResumeLayout(false);
         this._GroupBoxHoliday.ResumeLayout(false);
         this.ResumeLayout(false);

      }
   }
}
