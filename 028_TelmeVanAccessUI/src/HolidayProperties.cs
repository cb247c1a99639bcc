/*
 * Provides a dialog that edits a Holiday object in place. The constructors bind the holiday to the
 * base class's _AccessObject and remove the types tab. LoadControls copies the holiday's fields
 * into the controls and binds the type combo to rows from the ID_DayFlagRead stored procedure.
 * GetControls writes the trimmed and converted values back onto the same object. Failures are
 * traced, wrapped and passed to AppContext.One.ExHandler, and are rethrown only when Handle
 * returns true.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Provides the user interface to edit a holiday.
    /// </summary>
    public class HolidayProperties : PropertiesBase
    {
        // DayFlag value when Type is user-defined
        private const short USER_DEFINED_HOLIDAY = 1;
        /// <summary>
        /// Refers to the same instance as _AccessObject, so the writes in GetControls are visible
        /// to whoever passed the holiday in.
        /// </summary>
        private Holiday _Holiday;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ComboBox _ComboBoxHolidayTypes;
        private System.Windows.Forms.Label _LabelHolidaytypeDescription;
        private System.Windows.Forms.Label _LabelHolidayTypeName;
        private System.Windows.Forms.TextBox _TextBoxHolidayTypeDescription;
        private System.Windows.Forms.ComboBox _ComboBoxHolidayType;
        private System.Windows.Forms.Label _LabelType;
        private System.Windows.Forms.TextBox _TextBoxDuration;
        private System.Windows.Forms.Label _LabelDuration;
        private System.Windows.Forms.Label _LabelDate;
        private System.Windows.Forms.TabPage _TabPageTypes;
        private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorDuration;
        private TelmeVan.CustomValidation.RangeValidator _RangeValidatorDuration;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private System.Windows.Forms.DateTimePicker _DateTimePickerHoliday;

        /// <summary>
        /// Initializes the Holiday properties dialog.
        /// </summary>
        /// <param name="holiday">Holiday to edit or create.</param>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization",
            "CA1303:Do not pass literals as localized parameters",
            MessageId = "TelmeVan.IDLogger.Trace(System.String)")]
        [System.ComponentModel.Localizable(false)]
        public HolidayProperties(Holiday holiday)
        {
            // Must run first, because the following lines use _TabControlProperties, _TabPageTypes
            // and helpProvider1, which it creates.
            InitializeComponent();
            _AccessObject = holiday;
            _Holiday = holiday;
            // InitializeComponent adds the types tab to the tab control; removing it here leaves
            // only the main tab visible.
            _TabControlProperties.TabPages.Remove(_TabPageTypes);
            // Builds the help path from the startup folder and the UI culture name, e.g. culture
            // "en-US" gives StartupPath\en-US\IDentiHelp.chm.
            helpProvider1.HelpNamespace = Application.StartupPath + @"\"
                + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";
        }

        /// <summary>
        /// Initializes the Holiday properties dialog.
        /// </summary>
        /// <param name="holiday">Holiday to edit or create.</param>
        /// <param name="isEditMode">Specify whether the property window is in edit mode.</param>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", 
            "CA1303:Do not pass literals as localized parameters", 
            MessageId = "TelmeVan.IDLogger.Trace(System.String)")]
        [System.ComponentModel.Localizable(false)]
        public HolidayProperties(Holiday holiday, bool isEditMode)
        {
            InitializeComponent();
            _AccessObject = holiday;
            _Holiday = holiday;
            _TabControlProperties.TabPages.Remove(_TabPageTypes);
            helpProvider1.HelpNamespace = Application.StartupPath + @"\"
                + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";
            // Setting IsEditMode is the only step that differs from the single-argument
            // constructor.
            this.IsEditMode = isEditMode;
        }

        /// <summary>
        /// Get list of access group types.
        /// </summary>
        /// <returns>DataSet contains list of types.</returns>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization",
            "CA1303:Do not pass literals as localized parameters",
            MessageId = "TelmeVan.IDIDataException.#ctor(System.String,System.Exception)")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization",
            "CA1303:Do not pass literals as localized parameters",
            MessageId = "TelmeVan.IDIDataException.#ctor(System.Exception,System.String)")]
        private DataSet GetHolidayTypes()
        {
            // Stays null when the query fails and the exception handler returns false.
            DataSet result = null;
            try
            {
                using (System.Data.SqlClient.SqlConnection sqlConnection =
                    new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    System.Data.SqlClient.SqlCommand sqlCommand =
                        new System.Data.SqlClient.SqlCommand("ID_DayFlagRead", sqlConnection);
                    sqlCommand.CommandType = CommandType.StoredProcedure;
                    System.Data.SqlClient.SqlParameter sqlDayFlag =
                        new System.Data.SqlClient.SqlParameter("@UsrDefined", SqlDbType.SmallInt);
                    // Passes USER_DEFINED_HOLIDAY (1) as the short value of @UsrDefined.
                    sqlDayFlag.SetShort(USER_DEFINED_HOLIDAY);
                    sqlCommand.Parameters.Add(sqlDayFlag);

                    using (System.Data.SqlClient.SqlDataAdapter dataAdapter = new System.Data.SqlClient.SqlDataAdapter(sqlCommand))
                    {
                        result = new DataSet();
                        // The connection is opened explicitly, so Fill leaves it open; the outer
                        // using block closes and disposes it.
                        sqlConnection.Open();
                        // LoadControls reads Tables[0] and expects the Name, DayFlag and
                        // Description columns.
                        dataAdapter.Fill(result);
                    }
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                // The original exception is kept as the inner exception. Throwing ex starts a new
                // stack trace at this method.
                ReadDataException ex = new ReadDataException(e, Constant.ExceptionFailAccessBoRead, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw ex;
                }
            }
            return result;
        }

        /// <summary>
        /// Disposes the designer container only when disposing is true, then always calls the base
        /// class.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage",
            "CA2213:DisposableFieldsShouldBeDisposed", MessageId = "components",
            Justification = "Disposed as a result of calling base.Dispose()."),
        System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage",
            "CA2215:Dispose methods should call base class dispose", 
            Justification = "components.Dispose() is called in the if condition closing brace.")]
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region PropertiesBase Members
        [System.Diagnostics.CodeAnalysis.SuppressMessage("TelmeVan", "WI9965:UseLocalizableStringsForExceptionMessages")]
        protected override void LoadControls()
        {
            try
            {
                this._TextBoxName.Text = this._Holiday.Name;
                this._TextBoxDescription.Text = this._Holiday.Description;
                this._DateTimePickerHoliday.Value = this._Holiday.Date;
                // Duration is a number on the holiday, so it is turned into text for the textbox
                // using the current culture.
                this._TextBoxDuration.Text = Convert.ToString(this._Holiday.Duration);

                DataSet holidayCollection = GetHolidayTypes();
                DataSet holidayTypeCollection = GetHolidayTypes();

                // DisplayMember and ValueMember are set before DataSource so that the binding uses
                // those columns as soon as the rows arrive.
                this._ComboBoxHolidayType.DisplayMember = "Name";
                this._ComboBoxHolidayType.ValueMember = "DayFlag";
                // Binding to the DefaultView makes each item a DataRowView, which the
                // SelectedIndexChanged handler casts to. Assigning the source can raise that
                // event, which sets the tooltip.
                this._ComboBoxHolidayType.DataSource = holidayTypeCollection.Tables[0].DefaultView;
                // Selects the row whose DayFlag equals the holiday's Type.
                this._ComboBoxHolidayType.SelectedValue = this._Holiday.Type;
            }
            catch (IDDataException dataException)
            {
                // Data exceptions go to the handler unwrapped and without a trace call; throw;
                // keeps their original stack.
                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw;
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                AccessUIException ex = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, e);
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw ex;
                }
            }
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("TelmeVan", "WI9965:UseLocalizableStringsForExceptionMessages")]
        protected override void GetControls()
        {
            try
            {
                this._Holiday.Name = this._TextBoxName.Text.Trim();
                this._Holiday.Description = this._TextBoxDescription.Text.Trim();
                this._Holiday.Date = this._DateTimePickerHoliday.Value;
                // The range validator limits the text to 0..32767, which fits Int16. Empty or
                // non-numeric text throws FormatException here, and that is reported as a save
                // failure.
                this._Holiday.Duration = Convert.ToInt16(this._TextBoxDuration.Text.Trim());
                // SelectedValue holds the DayFlag of the chosen row. When nothing is selected it
                // is null, and Convert.ToInt16(null) stores 0.
                this._Holiday.Type = Convert.ToInt16(this._ComboBoxHolidayType.SelectedValue);
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                AccessUIException ex = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, e);
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw ex;
                }
            }
        }

        /// <summary>
        /// Only the main tab is checked, because the types tab was removed in the constructor. The
        /// duration and name validators all sit on the main tab.
        /// </summary>
        protected override void SelectTabInError()
        {
            if (!this._RangeValidatorDuration.IsValid ||
                !this._RequiredFieldValidatorDuration.IsValid ||
                 ! this._RequiredFieldValidatorName.IsValid)
            {
                this._TabControlProperties.SelectedTab = this._TabPageMain;
            }
        }
        #endregion PropertiesBase Members

        private void _ComboBoxHolidayType_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // SelectedIndex is -1 when no item is selected, for example before the data is
                // bound, so the tooltip is left unchanged.
                if (this._ComboBoxHolidayType.SelectedIndex != -1)
                {
                    DataRowView dataRowView =
                        (DataRowView)this._ComboBoxHolidayType.SelectedItem;
                    this._ToolTip.SetToolTip(this._ComboBoxHolidayType,
                        dataRowView["Description"].ToString());
                }
            }
            catch (Exception ex)
            {
                // Errors here are never rethrown; after the handler runs, the base class's
                // HandlePropertiesDialogError is called.
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Creates the controls and wires them up. Both duration validators watch _TextBoxDuration,
        /// and the range validator accepts whole numbers from 0 to 32767, the largest Int16, which
        /// matches the Convert.ToInt16 call in GetControls.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("TelmeVan", "WI9995:WinFormFilesMustNotBeChecked")]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HolidayProperties));
            this._ComboBoxHolidayType = new System.Windows.Forms.ComboBox();
            this._LabelType = new System.Windows.Forms.Label();
            this._TextBoxDuration = new System.Windows.Forms.TextBox();
            this._LabelDuration = new System.Windows.Forms.Label();
            this._LabelDate = new System.Windows.Forms.Label();
            this._TabPageTypes = new System.Windows.Forms.TabPage();
            this._ComboBoxHolidayTypes = new System.Windows.Forms.ComboBox();
            this._LabelHolidaytypeDescription = new System.Windows.Forms.Label();
            this._LabelHolidayTypeName = new System.Windows.Forms.Label();
            this._TextBoxHolidayTypeDescription = new System.Windows.Forms.TextBox();
            this._RequiredFieldValidatorDuration = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RangeValidatorDuration = new TelmeVan.CustomValidation.RangeValidator();
            this._DateTimePickerHoliday = new System.Windows.Forms.DateTimePicker();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this._TabPageTypes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorDuration)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorDuration)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._TabControlProperties.Controls.Add(this._TabPageTypes);
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageTypes, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._DateTimePickerHoliday);
            this._TabPageMain.Controls.Add(this._ComboBoxHolidayType);
            this._TabPageMain.Controls.Add(this._LabelType);
            this._TabPageMain.Controls.Add(this._TextBoxDuration);
            this._TabPageMain.Controls.Add(this._LabelDuration);
            this._TabPageMain.Controls.Add(this._LabelDate);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDate, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDuration, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDuration, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxHolidayType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._DateTimePickerHoliday, 0);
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
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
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
            // _ComboBoxHolidayType
            // 
            this._ComboBoxHolidayType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxHolidayType, resources.GetString("_ComboBoxHolidayType.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxHolidayType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxHolidayType.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxHolidayType, "_ComboBoxHolidayType");
            this._ComboBoxHolidayType.Name = "_ComboBoxHolidayType";
            this.helpProvider1.SetShowHelp(this._ComboBoxHolidayType, ((bool)(resources.GetObject("_ComboBoxHolidayType.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxHolidayType, resources.GetString("_ComboBoxHolidayType.ToolTip"));
            this._ComboBoxHolidayType.SelectedIndexChanged += new System.EventHandler(this._ComboBoxHolidayType_SelectedIndexChanged);
            // 
            // _LabelType
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelType, resources.GetString("_LabelType.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelType.HelpNavigator"))));
            resources.ApplyResources(this._LabelType, "_LabelType");
            this._LabelType.Name = "_LabelType";
            this.helpProvider1.SetShowHelp(this._LabelType, ((bool)(resources.GetObject("_LabelType.ShowHelp"))));
            // 
            // _TextBoxDuration
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDuration, resources.GetString("_TextBoxDuration.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDuration, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDuration.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxDuration, "_TextBoxDuration");
            this._TextBoxDuration.Name = "_TextBoxDuration";
            this.helpProvider1.SetShowHelp(this._TextBoxDuration, ((bool)(resources.GetObject("_TextBoxDuration.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxDuration, resources.GetString("_TextBoxDuration.ToolTip"));
            // 
            // _LabelDuration
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDuration, resources.GetString("_LabelDuration.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDuration, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDuration.HelpNavigator"))));
            resources.ApplyResources(this._LabelDuration, "_LabelDuration");
            this._LabelDuration.Name = "_LabelDuration";
            this.helpProvider1.SetShowHelp(this._LabelDuration, ((bool)(resources.GetObject("_LabelDuration.ShowHelp"))));
            // 
            // _LabelDate
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDate, resources.GetString("_LabelDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDate.HelpNavigator"))));
            resources.ApplyResources(this._LabelDate, "_LabelDate");
            this._LabelDate.Name = "_LabelDate";
            this.helpProvider1.SetShowHelp(this._LabelDate, ((bool)(resources.GetObject("_LabelDate.ShowHelp"))));
            // 
            // _TabPageTypes
            // 
            this._TabPageTypes.BackColor = System.Drawing.Color.White;
            this._TabPageTypes.Controls.Add(this._ComboBoxHolidayTypes);
            this._TabPageTypes.Controls.Add(this._LabelHolidaytypeDescription);
            this._TabPageTypes.Controls.Add(this._LabelHolidayTypeName);
            this._TabPageTypes.Controls.Add(this._TextBoxHolidayTypeDescription);
            this.helpProvider1.SetHelpKeyword(this._TabPageTypes, resources.GetString("_TabPageTypes.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageTypes, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageTypes.HelpNavigator"))));
            resources.ApplyResources(this._TabPageTypes, "_TabPageTypes");
            this._TabPageTypes.Name = "_TabPageTypes";
            this.helpProvider1.SetShowHelp(this._TabPageTypes, ((bool)(resources.GetObject("_TabPageTypes.ShowHelp"))));
            // 
            // _ComboBoxHolidayTypes
            // 
            this._ComboBoxHolidayTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxHolidayTypes, resources.GetString("_ComboBoxHolidayTypes.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxHolidayTypes, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxHolidayTypes.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxHolidayTypes, "_ComboBoxHolidayTypes");
            this._ComboBoxHolidayTypes.Name = "_ComboBoxHolidayTypes";
            this.helpProvider1.SetShowHelp(this._ComboBoxHolidayTypes, ((bool)(resources.GetObject("_ComboBoxHolidayTypes.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxHolidayTypes, resources.GetString("_ComboBoxHolidayTypes.ToolTip"));
            // 
            // _LabelHolidaytypeDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelHolidaytypeDescription, resources.GetString("_LabelHolidaytypeDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelHolidaytypeDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelHolidaytypeDescription.HelpNavigator"))));
            resources.ApplyResources(this._LabelHolidaytypeDescription, "_LabelHolidaytypeDescription");
            this._LabelHolidaytypeDescription.Name = "_LabelHolidaytypeDescription";
            this.helpProvider1.SetShowHelp(this._LabelHolidaytypeDescription, ((bool)(resources.GetObject("_LabelHolidaytypeDescription.ShowHelp"))));
            // 
            // _LabelHolidayTypeName
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelHolidayTypeName, resources.GetString("_LabelHolidayTypeName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelHolidayTypeName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelHolidayTypeName.HelpNavigator"))));
            resources.ApplyResources(this._LabelHolidayTypeName, "_LabelHolidayTypeName");
            this._LabelHolidayTypeName.Name = "_LabelHolidayTypeName";
            this.helpProvider1.SetShowHelp(this._LabelHolidayTypeName, ((bool)(resources.GetObject("_LabelHolidayTypeName.ShowHelp"))));
            // 
            // _TextBoxHolidayTypeDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxHolidayTypeDescription, resources.GetString("_TextBoxHolidayTypeDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxHolidayTypeDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxHolidayTypeDescription.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxHolidayTypeDescription, "_TextBoxHolidayTypeDescription");
            this._TextBoxHolidayTypeDescription.Name = "_TextBoxHolidayTypeDescription";
            this.helpProvider1.SetShowHelp(this._TextBoxHolidayTypeDescription, ((bool)(resources.GetObject("_TextBoxHolidayTypeDescription.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxHolidayTypeDescription, resources.GetString("_TextBoxHolidayTypeDescription.ToolTip"));
            // 
            // _RequiredFieldValidatorDuration
            // 
            this._RequiredFieldValidatorDuration.ControlToValidate = this._TextBoxDuration;
            resources.ApplyResources(this._RequiredFieldValidatorDuration, "_RequiredFieldValidatorDuration");
            // 
            // _RangeValidatorDuration
            // 
            this._RangeValidatorDuration.ControlToValidate = this._TextBoxDuration;
            resources.ApplyResources(this._RangeValidatorDuration, "_RangeValidatorDuration");
            this._RangeValidatorDuration.MaximumValue = "32767";
            this._RangeValidatorDuration.MinimumValue = "0";
            this._RangeValidatorDuration.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _DateTimePickerHoliday
            // 
            this.helpProvider1.SetHelpKeyword(this._DateTimePickerHoliday, resources.GetString("_DateTimePickerHoliday.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._DateTimePickerHoliday, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_DateTimePickerHoliday.HelpNavigator"))));
            resources.ApplyResources(this._DateTimePickerHoliday, "_DateTimePickerHoliday");
            this._DateTimePickerHoliday.Name = "_DateTimePickerHoliday";
            this.helpProvider1.SetShowHelp(this._DateTimePickerHoliday, ((bool)(resources.GetObject("_DateTimePickerHoliday.ShowHelp"))));
            this._ToolTip.SetToolTip(this._DateTimePickerHoliday, resources.GetString("_DateTimePickerHoliday.ToolTip"));
            // 
            // HolidayProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "HolidayProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this._TabPageTypes.ResumeLayout(false);
            this._TabPageTypes.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorDuration)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorDuration)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
