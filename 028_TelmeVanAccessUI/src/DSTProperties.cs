/*
 * Edits a DST record in a properties dialog, keeping the record's year, location, time format and
 * start/end instants in sync with the form. LoadControls fills the location and time-format
 * lookups, copies the record into the controls, and only then attaches the combo-box change
 * handlers. Changing the location, the time format or the year calls DefaultDateUpdate, which asks
 * DaylightSavingsTime for that year and location's start and end and rewrites the pickers.
 * GetControls then joins each date picker with its time picker and writes the result back into the
 * same record object that is also stored as _AccessObject.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Data;
using System.Diagnostics;
using System.Threading;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI;
using TelmeVan.Premisys;
using TelmeVan.Access;
using TelmeVan.Common;
using TelmeVan.Data;
using TelmeVan;

namespace TelmeVan.AccessUI
{
    public class DSTProperties : PropertiesBase
    {
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// The record being edited; the constructor assigns the same instance to _AccessObject, so
        /// edits made by GetControls reach the object held by the base class.
        /// </summary>
        DST _DaylightSavingTime;
        ComboBox _ComboBoxLocation;
        ComboBox _ComboBoxTimeFormat;
        DateTimePicker _DateTimePickerEndDate;
        DateTimePicker _DateTimePickerStartDate;
        Label _LabelLocation;
        Label _LabelEndTime;
        Label _LabelTimeFormat;
        Label _LabelStartTime;
        Label _LabelYear;
        TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorYear;
        TelmeVan.CustomValidation.RangeValidator _RangeValidatorYear;
        MaskedTextBox _MaskedTextBoxYear;
        DateTimePicker _DateTimePickerStartTime;
        HelpProvider helpProvider1;
        DateTimePicker _DateTimePickerEndTime;

        // *******************************************
        // *                                         *
        // *              Constructors               * 
        // *                                         *
        // *******************************************

        #region Constructors

        public DSTProperties(DST dst)
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();
            _AccessObject = dst;
            _DaylightSavingTime = dst;

            // This runs after InitializeComponent, which creates the validator and sets its
            // minimum to 1000; the current year replaces that minimum, so a past year fails
            // validation.
            _RangeValidatorYear.MinimumValue = DateTime.Now.Year.ToString();
            _MaskedTextBoxYear.Text = DateTime.Now.Year.ToString(); //set current year
            // The help file is looked up in a subfolder named after the UI culture, e.g. culture
            // "en-US" gives StartupPath\en-US\IDentiHelp.chm.
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" + Thread.CurrentThread.CurrentUICulture.Name + "\\" + "IDentiHelp.chm";
        }

        #endregion

        // *******************************************
        // *                                         *
        // *              Utility Methods            * 
        // *                                         *
        // *******************************************
        #region Utility Methods
        
        /// <summary>
        /// Update time format base on selected country bias
        /// </summary>
        private void TimeFormatUpdate()
        {
            int nLocationID = 0;
            DataRowView RowViewSelected = null;

            RowViewSelected = (DataRowView)_ComboBoxLocation.SelectedItem;
            if (RowViewSelected != null)
            {
                nLocationID = Convert.ToInt32(RowViewSelected["Location_ID"]);
                // Location 0 selects time format value 1 and location 1 selects value 0; any other
                // location leaves the format as it is. Once LoadControls has attached the
                // handlers, setting SelectedValue can raise the time-format handler, which runs
                // DefaultDateUpdate again.
                switch (nLocationID)
                {
                    case 0:
                        _ComboBoxTimeFormat.SelectedValue = 1;
                        break;
                    case 1:
                        _ComboBoxTimeFormat.SelectedValue = 0;
                        break;
                }                
            }
        }

        /// <summary>
        /// Replaces all four pickers with the computed start and end for the typed year and the
        /// selected location, overwriting whatever the user entered there.
        /// </summary>
        private void DefaultDateUpdate()
        {
            int nYear = DateTime.Now.Year;
            int nLocationID = 0;
            DataRowView RowViewSelected = null;
            DateTime sStartDate = DateTime.MinValue;
            DateTime sEndDate = DateTime.MinValue;

            RowViewSelected = (DataRowView)_ComboBoxLocation.SelectedItem;
            // Convert.ToInt32 throws on text that is not a number; every caller catches this and
            // reports it through the exception handler.
            nYear = Convert.ToInt32(_MaskedTextBoxYear.Text);
            // Only years from the current year up to the validator's maximum (9998) recompute
            // anything; a partial entry such as "20" falls below the current year, so the pickers
            // are left unchanged.
            if (nYear >= DateTime.Now.Year && nYear <= Convert.ToInt32(_RangeValidatorYear.MaximumValue))
            {
                if (RowViewSelected != null)
                {
                    nLocationID = Convert.ToInt32(RowViewSelected["Location_ID"]);
                    sStartDate = DaylightSavingsTime.GetStartDate(nYear, nLocationID);
                    sEndDate = DaylightSavingsTime.GetEndDate(nYear, nLocationID);
                    // The date pickers get only the date part, while the time pickers get the full
                    // value; GetControls later reads only the hour, minute and second from the
                    // time pickers.
                    _DateTimePickerStartDate.Value = sStartDate.Date;
                    _DateTimePickerEndDate.Value = sEndDate.Date;
                    _DateTimePickerStartTime.Value = sStartDate;
                    _DateTimePickerEndTime.Value = sEndDate;
                }
            }
        }



        protected override void SetAdvancedUI()
        {
            // bool.Parse throws unless the setting reads "true" or "false". When it is false, the
            // pickers are read-only and only a change of location, time format or year moves the
            // dates.
            bool fShowAdvancedUI = bool.Parse(AppContext.One.Settings.ShowAdvancedUI);

            _DateTimePickerStartDate.Enabled = fShowAdvancedUI;
            _DateTimePickerStartTime.Enabled = fShowAdvancedUI;
            _DateTimePickerEndDate.Enabled = fShowAdvancedUI;
            _DateTimePickerEndTime.Enabled = fShowAdvancedUI;
        }

        protected override void LoadControls()
        {
            DataSet CustomLookupData = null;

            try
            {
                //Time Format lookup
                CustomLookupData = Lookup.GetLookUp("ID_TimeFormatRead");
                // DisplayMember and ValueMember are set before DataSource so the binding uses
                // those columns from the start.
                _ComboBoxTimeFormat.DisplayMember = "Name";
                _ComboBoxTimeFormat.ValueMember = "TimeFormat_ID";
                _ComboBoxTimeFormat.DataSource = CustomLookupData.Tables[0].DefaultView;
                //DST Location Format lookup
                CustomLookupData = Lookup.GetLookUp("ID_DSTLocationLookup");
                _ComboBoxLocation.DisplayMember = "Name";
                _ComboBoxLocation.ValueMember = "Location_ID";
                _ComboBoxLocation.DataSource = CustomLookupData.Tables[0].DefaultView;

                //Assign the values into form
                _TextBoxName.Text = _DaylightSavingTime.Name;
                _TextBoxDescription.Text = _DaylightSavingTime.Description;
                _MaskedTextBoxYear.Text = _DaylightSavingTime.Year.ToString();
                
                // Selection is by ID through ValueMember; the year is assigned just before, and
                // the dates after, so the stored dates replace any defaults the year's TextChanged
                // handler may compute.
                _ComboBoxLocation.SelectedValue = _DaylightSavingTime.Location_ID;
                _ComboBoxTimeFormat.SelectedValue = _DaylightSavingTime.TimeFormat_ID;

                _DateTimePickerStartDate.Value = _DaylightSavingTime.Start_Date;
                _DateTimePickerEndDate.Value = _DaylightSavingTime.End_Date;
                _DateTimePickerStartTime.Value = _DaylightSavingTime.Start_Date;
                _DateTimePickerEndTime.Value = _DaylightSavingTime.End_Date;

                // The handlers are attached only after the stored values are loaded, so filling
                // and selecting the combos does not overwrite the record's saved dates with
                // computed defaults.
                _ComboBoxTimeFormat.SelectedIndexChanged +=
                    new EventHandler(_ComboBoxTimeFormat_SelectedIndexChanged);
                _ComboBoxLocation.SelectedIndexChanged +=
                    new EventHandler(_ComboBoxLocation_SelectedIndexChanged);
            }
            catch (IDDataException BE)
            {
                // The data exception is rethrown only when the handler returns true; otherwise
                // loading stops quietly at the failing step.
                if (AppContext.One.ExHandler.Handle(BE))
                {
                    throw;
                }
            }
            catch (Exception e)
            {
                // Any other failure breaks into an attached debugger, is traced, and is wrapped as
                // a load failure before going to the same handler.
                if (Debugger.IsAttached)
                {
                    Debugger.Break();
                }

                Trace.WriteLine(Constant.LabelSource + e.Source + ", " + Constant.LabelDescription + e.Message);
                AccessUIException AccessEx = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, e);
                if (AppContext.One.ExHandler.Handle(AccessEx)) throw AccessEx;
            }
        }

        protected override void GetControls()
        {
            DateTime StartDate;
            DateTime EndDate;

            try
            {
                // The date comes from the date picker and the time from the time picker, e.g. a
                // start date of day D and a start time of 02:00:00 give D at 02:00:00;
                // milliseconds are dropped.
                StartDate = new DateTime(_DateTimePickerStartDate.Value.Year, _DateTimePickerStartDate.Value.Month, _DateTimePickerStartDate.Value.Day, _DateTimePickerStartTime.Value.Hour, _DateTimePickerStartTime.Value.Minute, _DateTimePickerStartTime.Value.Second);
                EndDate = new DateTime(_DateTimePickerEndDate.Value.Year, _DateTimePickerEndDate.Value.Month, _DateTimePickerEndDate.Value.Day, _DateTimePickerEndTime.Value.Hour, _DateTimePickerEndTime.Value.Minute, _DateTimePickerEndTime.Value.Second);

                _DaylightSavingTime.Name = _TextBoxName.Text.Trim();
                _DaylightSavingTime.Description = _TextBoxDescription.Text.Trim();
                // A year that is not a number throws here; the catch then reports it as a save
                // failure, and the record may already hold the new name and description.
                _DaylightSavingTime.Year = Convert.ToInt32(_MaskedTextBoxYear.Text.Trim());
                _DaylightSavingTime.TimeFormat_ID = Convert.ToInt32(_ComboBoxTimeFormat.SelectedValue);
                // If no location is selected, SelectedValue is null and Convert.ToInt32 returns 0.
                _DaylightSavingTime.Location_ID = Convert.ToInt32(_ComboBoxLocation.SelectedValue);
                _DaylightSavingTime.Start_Date = StartDate;
                _DaylightSavingTime.End_Date = EndDate;
            }
            catch (Exception e)
            {
                if (Debugger.IsAttached)
                {
                    Debugger.Break();
                }

                Trace.WriteLine(Constant.LabelSource + e.Source + ", " + Constant.LabelDescription + e.Message);
                AccessUIException AccessEx = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, e);
                if (AppContext.One.ExHandler.Handle(AccessEx)) throw AccessEx;
            }
        }

        #endregion



        // *******************************************
        // *                                         *
        // *                Destructor               * 
        // *                                         *
        // *******************************************

        #region Destructor

        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on an explicit dispose; the base class is
            // disposed in both cases.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion


        #region Event Handlers

        /// <summary>
        /// Shows the selected location's Description column as the tooltip, then recomputes the
        /// dates for the new location.
        /// </summary>
        void _ComboBoxLocation_SelectedIndexChanged(object sender, EventArgs e)
        {
            DataRowView RowViewSelected = null;

            try
            {
                RowViewSelected = (DataRowView)_ComboBoxLocation.SelectedItem;
                if (RowViewSelected != null)
                {
                    _ToolTip.SetToolTip((System.Windows.Forms.Control)sender, RowViewSelected["Description"].ToString());
                }

                //update daylight saving start end datetime and time format
                DefaultDateUpdate();
                // Dates are recomputed before the time format is set; setting the format can raise
                // the time-format handler, which runs DefaultDateUpdate a second time with the
                // same inputs.
                TimeFormatUpdate();
            }
            catch (Exception ex)
            {
               // The handler's return value is ignored here; the error is always passed on to
               // HandlePropertiesDialogError instead of being rethrown.
               AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        /// <summary>
        /// Shows the selected format's Description as the tooltip and recomputes the dates; the
        /// format itself is not used by DefaultDateUpdate.
        /// </summary>
        void _ComboBoxTimeFormat_SelectedIndexChanged(object sender, EventArgs e)
        {
            DataRowView RowViewSelected = null;

            try
            {
                RowViewSelected = (DataRowView)_ComboBoxTimeFormat.SelectedItem;
                if (RowViewSelected != null)
                {
                    _ToolTip.SetToolTip((System.Windows.Forms.Control)sender, RowViewSelected["Description"].ToString());
                }

                DefaultDateUpdate();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }

        }

        #endregion

        private void _MaskedTextBoxYear_TextChanged(object sender, EventArgs e)
        {
            try
            {
                // Empty text is skipped because Convert.ToInt32 on an empty string would throw;
                // this handler is attached in InitializeComponent, so it also runs when the
                // constructor and LoadControls set the year.
                if (_MaskedTextBoxYear.Text != string.Empty)
                {
                    DefaultDateUpdate();
                    TimeFormatUpdate();
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }
        
        #region InitializeComponent

        /// <summary>
        /// Builds the controls from localized resources, sets the year validators, gives the year
        /// box its TextChanged handler, and sets a fixed default value on each date picker.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DSTProperties));
            this._ComboBoxLocation = new System.Windows.Forms.ComboBox();
            this._ComboBoxTimeFormat = new System.Windows.Forms.ComboBox();
            this._DateTimePickerEndDate = new System.Windows.Forms.DateTimePicker();
            this._DateTimePickerStartDate = new System.Windows.Forms.DateTimePicker();
            this._LabelLocation = new System.Windows.Forms.Label();
            this._LabelEndTime = new System.Windows.Forms.Label();
            this._LabelTimeFormat = new System.Windows.Forms.Label();
            this._LabelStartTime = new System.Windows.Forms.Label();
            this._LabelYear = new System.Windows.Forms.Label();
            this._RequiredFieldValidatorYear = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._MaskedTextBoxYear = new System.Windows.Forms.MaskedTextBox();
            this._RangeValidatorYear = new TelmeVan.CustomValidation.RangeValidator();
            this._DateTimePickerStartTime = new System.Windows.Forms.DateTimePicker();
            this._DateTimePickerEndTime = new System.Windows.Forms.DateTimePicker();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorYear)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorYear)).BeginInit();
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
            this._TabPageMain.Controls.Add(this._DateTimePickerEndTime);
            this._TabPageMain.Controls.Add(this._MaskedTextBoxYear);
            this._TabPageMain.Controls.Add(this._ComboBoxLocation);
            this._TabPageMain.Controls.Add(this._ComboBoxTimeFormat);
            this._TabPageMain.Controls.Add(this._DateTimePickerStartTime);
            this._TabPageMain.Controls.Add(this._DateTimePickerEndDate);
            this._TabPageMain.Controls.Add(this._DateTimePickerStartDate);
            this._TabPageMain.Controls.Add(this._LabelLocation);
            this._TabPageMain.Controls.Add(this._LabelEndTime);
            this._TabPageMain.Controls.Add(this._LabelTimeFormat);
            this._TabPageMain.Controls.Add(this._LabelStartTime);
            this._TabPageMain.Controls.Add(this._LabelYear);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelYear, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelStartTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelTimeFormat, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelEndTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelLocation, 0);
            this._TabPageMain.Controls.SetChildIndex(this._DateTimePickerStartDate, 0);
            this._TabPageMain.Controls.SetChildIndex(this._DateTimePickerEndDate, 0);
            this._TabPageMain.Controls.SetChildIndex(this._DateTimePickerStartTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxTimeFormat, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxLocation, 0);
            this._TabPageMain.Controls.SetChildIndex(this._MaskedTextBoxYear, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._DateTimePickerEndTime, 0);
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
            resources.ApplyResources(this._LabelImage, "_LabelImage");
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
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            // 
            // _ButtonOK
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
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
            // _ComboBoxLocation
            // 
            this._ComboBoxLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxLocation, resources.GetString("_ComboBoxLocation.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxLocation, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxLocation.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxLocation, "_ComboBoxLocation");
            this._ComboBoxLocation.Name = "_ComboBoxLocation";
            this.helpProvider1.SetShowHelp(this._ComboBoxLocation, ((bool)(resources.GetObject("_ComboBoxLocation.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxLocation, resources.GetString("_ComboBoxLocation.ToolTip"));
            // 
            // _ComboBoxTimeFormat
            // 
            this._ComboBoxTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxTimeFormat, resources.GetString("_ComboBoxTimeFormat.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxTimeFormat, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxTimeFormat.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxTimeFormat, "_ComboBoxTimeFormat");
            this._ComboBoxTimeFormat.Name = "_ComboBoxTimeFormat";
            this.helpProvider1.SetShowHelp(this._ComboBoxTimeFormat, ((bool)(resources.GetObject("_ComboBoxTimeFormat.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxTimeFormat, resources.GetString("_ComboBoxTimeFormat.ToolTip"));
            // 
            // _DateTimePickerEndDate
            // 
            resources.ApplyResources(this._DateTimePickerEndDate, "_DateTimePickerEndDate");
            this.helpProvider1.SetHelpKeyword(this._DateTimePickerEndDate, resources.GetString("_DateTimePickerEndDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._DateTimePickerEndDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_DateTimePickerEndDate.HelpNavigator"))));
            this._DateTimePickerEndDate.Name = "_DateTimePickerEndDate";
            this.helpProvider1.SetShowHelp(this._DateTimePickerEndDate, ((bool)(resources.GetObject("_DateTimePickerEndDate.ShowHelp"))));
            this._ToolTip.SetToolTip(this._DateTimePickerEndDate, resources.GetString("_DateTimePickerEndDate.ToolTip"));
            this._DateTimePickerEndDate.Value = new System.DateTime(2006, 10, 30, 0, 0, 0, 0);
            // 
            // _DateTimePickerStartDate
            // 
            resources.ApplyResources(this._DateTimePickerStartDate, "_DateTimePickerStartDate");
            this.helpProvider1.SetHelpKeyword(this._DateTimePickerStartDate, resources.GetString("_DateTimePickerStartDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._DateTimePickerStartDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_DateTimePickerStartDate.HelpNavigator"))));
            this._DateTimePickerStartDate.Name = "_DateTimePickerStartDate";
            this.helpProvider1.SetShowHelp(this._DateTimePickerStartDate, ((bool)(resources.GetObject("_DateTimePickerStartDate.ShowHelp"))));
            this._ToolTip.SetToolTip(this._DateTimePickerStartDate, resources.GetString("_DateTimePickerStartDate.ToolTip"));
            this._DateTimePickerStartDate.Value = new System.DateTime(2006, 10, 30, 0, 0, 0, 0);
            // 
            // _LabelLocation
            // 
            resources.ApplyResources(this._LabelLocation, "_LabelLocation");
            this.helpProvider1.SetHelpKeyword(this._LabelLocation, resources.GetString("_LabelLocation.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelLocation, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelLocation.HelpNavigator"))));
            this._LabelLocation.Name = "_LabelLocation";
            this.helpProvider1.SetShowHelp(this._LabelLocation, ((bool)(resources.GetObject("_LabelLocation.ShowHelp"))));
            // 
            // _LabelEndTime
            // 
            resources.ApplyResources(this._LabelEndTime, "_LabelEndTime");
            this.helpProvider1.SetHelpKeyword(this._LabelEndTime, resources.GetString("_LabelEndTime.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelEndTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelEndTime.HelpNavigator"))));
            this._LabelEndTime.Name = "_LabelEndTime";
            this.helpProvider1.SetShowHelp(this._LabelEndTime, ((bool)(resources.GetObject("_LabelEndTime.ShowHelp"))));
            // 
            // _LabelTimeFormat
            // 
            resources.ApplyResources(this._LabelTimeFormat, "_LabelTimeFormat");
            this.helpProvider1.SetHelpKeyword(this._LabelTimeFormat, resources.GetString("_LabelTimeFormat.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelTimeFormat, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelTimeFormat.HelpNavigator"))));
            this._LabelTimeFormat.Name = "_LabelTimeFormat";
            this.helpProvider1.SetShowHelp(this._LabelTimeFormat, ((bool)(resources.GetObject("_LabelTimeFormat.ShowHelp"))));
            // 
            // _LabelStartTime
            // 
            resources.ApplyResources(this._LabelStartTime, "_LabelStartTime");
            this.helpProvider1.SetHelpKeyword(this._LabelStartTime, resources.GetString("_LabelStartTime.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelStartTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelStartTime.HelpNavigator"))));
            this._LabelStartTime.Name = "_LabelStartTime";
            this.helpProvider1.SetShowHelp(this._LabelStartTime, ((bool)(resources.GetObject("_LabelStartTime.ShowHelp"))));
            // 
            // _LabelYear
            // 
            resources.ApplyResources(this._LabelYear, "_LabelYear");
            this.helpProvider1.SetHelpKeyword(this._LabelYear, resources.GetString("_LabelYear.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelYear, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelYear.HelpNavigator"))));
            this._LabelYear.Name = "_LabelYear";
            this.helpProvider1.SetShowHelp(this._LabelYear, ((bool)(resources.GetObject("_LabelYear.ShowHelp"))));
            // 
            // _RequiredFieldValidatorYear
            // 
            this._RequiredFieldValidatorYear.ControlToValidate = this._MaskedTextBoxYear;
            resources.ApplyResources(this._RequiredFieldValidatorYear, "_RequiredFieldValidatorYear");
            // 
            // _MaskedTextBoxYear
            // 
            this._MaskedTextBoxYear.AllowPromptAsInput = false;
            this._MaskedTextBoxYear.AsciiOnly = true;
            this._MaskedTextBoxYear.BeepOnError = true;
            this.helpProvider1.SetHelpKeyword(this._MaskedTextBoxYear, resources.GetString("_MaskedTextBoxYear.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._MaskedTextBoxYear, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_MaskedTextBoxYear.HelpNavigator"))));
            this._MaskedTextBoxYear.HidePromptOnLeave = true;
            resources.ApplyResources(this._MaskedTextBoxYear, "_MaskedTextBoxYear");
            this._MaskedTextBoxYear.Name = "_MaskedTextBoxYear";
            this.helpProvider1.SetShowHelp(this._MaskedTextBoxYear, ((bool)(resources.GetObject("_MaskedTextBoxYear.ShowHelp"))));
            this._ToolTip.SetToolTip(this._MaskedTextBoxYear, resources.GetString("_MaskedTextBoxYear.ToolTip"));
            this._MaskedTextBoxYear.TextChanged += new System.EventHandler(this._MaskedTextBoxYear_TextChanged);
            // 
            // _RangeValidatorYear
            // 
            this._RangeValidatorYear.ControlToValidate = this._MaskedTextBoxYear;
            resources.ApplyResources(this._RangeValidatorYear, "_RangeValidatorYear");
            this._RangeValidatorYear.MaximumValue = "9998";
            this._RangeValidatorYear.MinimumValue = "1000";
            this._RangeValidatorYear.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _DateTimePickerStartTime
            // 
            this._DateTimePickerStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.helpProvider1.SetHelpKeyword(this._DateTimePickerStartTime, resources.GetString("_DateTimePickerStartTime.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._DateTimePickerStartTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_DateTimePickerStartTime.HelpNavigator"))));
            resources.ApplyResources(this._DateTimePickerStartTime, "_DateTimePickerStartTime");
            this._DateTimePickerStartTime.Name = "_DateTimePickerStartTime";
            this.helpProvider1.SetShowHelp(this._DateTimePickerStartTime, ((bool)(resources.GetObject("_DateTimePickerStartTime.ShowHelp"))));
            this._DateTimePickerStartTime.ShowUpDown = true;
            this._ToolTip.SetToolTip(this._DateTimePickerStartTime, resources.GetString("_DateTimePickerStartTime.ToolTip"));
            // 
            // _DateTimePickerEndTime
            // 
            this._DateTimePickerEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.helpProvider1.SetHelpKeyword(this._DateTimePickerEndTime, resources.GetString("_DateTimePickerEndTime.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._DateTimePickerEndTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_DateTimePickerEndTime.HelpNavigator"))));
            resources.ApplyResources(this._DateTimePickerEndTime, "_DateTimePickerEndTime");
            this._DateTimePickerEndTime.Name = "_DateTimePickerEndTime";
            this.helpProvider1.SetShowHelp(this._DateTimePickerEndTime, ((bool)(resources.GetObject("_DateTimePickerEndTime.ShowHelp"))));
            this._DateTimePickerEndTime.ShowUpDown = true;
            this._ToolTip.SetToolTip(this._DateTimePickerEndTime, resources.GetString("_DateTimePickerEndTime.ToolTip"));
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "DSTProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorYear)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorYear)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
