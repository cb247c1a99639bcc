/*
 * Edits a CardFormat object in a Windows Forms properties dialog. LoadControls copies the object's
 * name, description, active flag, function id, facility code, ID offset and Value9 to Value19 into
 * controls, and GetControls writes them back. GetControls also packs the checked control-flag
 * boxes into Value8. The function combo box drives the layout: its SelectedIndexChanged handler
 * relabels, shows or hides the value boxes. It fills the six shared checkboxes from the Wiegand or
 * MT2 lookup table and adds or removes the control flags tab. Each checkbox's Tag holds its flag
 * ID, so GetControls gives correct flags only after that handler has loaded the boxes for the
 * current function. Custom validators require each value box to parse as an Int16 from 0 to 32767.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using TelmeVan;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;

using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Members used here but not declared, such as _AccessObject, _TextBoxName,
	/// _TabControlProperties, _ToolTip and IsEditMode, come from PropertiesBase, since this class
	/// is not partial.
	/// </summary>
	public class CardFormatProperties : PropertiesBase
	{
		#region Private Const Fields
		/// <summary>
		/// Text written into value boxes that a function hides or disables, so GetControls still
		/// parses them and stores 0 instead of failing on empty text.
		/// </summary>
		private const string DEFAULT_VALUE = "0";
		/// <summary>
		/// Marks "no facility code". LoadControls unchecks the facility checkbox when FacilityCode
		/// is -1, and the checkbox handler writes this text into the hidden box. It is also used as
		/// the range validator minimum, so -1 passes validation.
		/// </summary>
		private const string DEFAULT_NO_FACILITY_CODE = "-1";
		/// <summary>
		/// Function IDs are compared with the combo box SelectedValue in GetControlFlags and the
		/// SelectedIndexChanged handler; 0 and 3 share the same "fields off" behaviour.
		/// </summary>
		private const int FORMAT_NONE = 0;
		private const int FORMAT_WIEGAND = 1;
		private const int FORMAT_MAG_STRIPE = 2;
		private const int FORMAT_NOT_USED = 3;
		/// <summary>
		/// Bounds passed to IsValid for Value9 to Value19; 32767 equals Int16.MaxValue, so the
		/// check in effect only rejects negatives and text that does not parse.
		/// </summary>
		private const Int16 VALIDATOR_MIN = 0;
		private const Int16 VALIDATOR_MAX = 32767;
		/// <summary>
		/// Tab index at which the control flags page is reinserted, placing it directly after the
		/// first page.
		/// </summary>
		private const int INSERT_INDEX = 1;
		#endregion

		#region Private Data Members
		/// <summary>
		/// Same instance as _AccessObject, held with its concrete type so the card format
		/// properties can be read and written without casts.
		/// </summary>
		private CardFormat _CardFormat;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		private ComboBox _ComboBoxCardFormatFunction;
		private TextBox _TextBoxValue19;
		private TextBox _TextBoxValue18;
		private TextBox _TextBoxValue17;
		private TextBox _TextBoxValue16;
		private TextBox _TextBoxValue15;
		private Label _LabelValue19;
		private Label _LabelValue18;
		private Label _LabelValue17;
		private Label _LabelValue16;
		private Label _LabelValue15;
		private TextBox _TextBoxValue14;
		private TextBox _TextBoxValue13;
		private TextBox _TextBoxValue12;
		private TextBox _TextBoxValue11;
		private Label _LabelValue14;
		private Label _LabelValue13;
		private Label _LabelValue12;
		private Label _LabelValue11;
		private TextBox _TextBoxIDOffset;
		private Label _LabelIDOffset;
		private TextBox _TextBoxFacilityCode;
		private TextBox _TextBoxValue9;
		private TextBox _TextBoxValue10;
		private Label _LabelValue9;
		private Label _LabelValue10;
		private Label _LabelCardFormatFunction;
		private TabPage _TabPageControlFlags;
		/// <summary>
		/// Checkboxes 1 to 6 are shared by both flag sets: Wiegand uses all six, MT2 only the first
		/// two. Their Tag is overwritten with the lookup entry's ID each time a function is
		/// selected.
		/// </summary>
		private CheckBox _CheckBox5;
		private CheckBox _CheckBox4;
		private CheckBox _CheckBox3;
		private CheckBox _CheckBox2;
		private CheckBox checkBoxActive;
		/// <summary>
		/// Each required validator is bound in InitializeComponent to the matching value text box
		/// so empty text is flagged before the custom range check.
		/// </summary>
		private RequiredFieldValidator _RequiredFieldValidatorValue9;
		private RequiredFieldValidator _RequiredFieldValidator10;
		private RequiredFieldValidator _RequiredFieldValidator11;
		private RequiredFieldValidator _RequiredFieldValidator12;
		private RequiredFieldValidator _RequiredFieldValidator13;
		private RequiredFieldValidator _RequiredFieldValidator14;
		private RequiredFieldValidator _RequiredFieldValidator15;
		private RequiredFieldValidator _RequiredFieldValidator16;
		private RequiredFieldValidator _RequiredFieldValidator18;
		private RequiredFieldValidator _RequiredFieldValidator19;
		private RequiredFieldValidator _RequiredFieldValidator17;
		/// <summary>
		/// Each custom validator raises Validating, which the matching handler below answers
		/// through ValidateDefault for its own text box.
		/// </summary>
		private CustomValidator _CustomValidatorValue9;
		private CustomValidator _CustomValidatorValue10;
		private CustomValidator _CustomValidatorValue11;
		private CustomValidator _CustomValidatorValue12;
		private CustomValidator _CustomValidatorValue13;
		private CustomValidator _CustomValidatorValue14;
		private CustomValidator _CustomValidatorValue15;
		private CustomValidator _CustomValidatorValue16;
		private CustomValidator _CustomValidatorValue17;
		private CustomValidator _CustomValidatorValue18;
		private CustomValidator _CustomValidatorValue19;
		private RequiredFieldValidator _RequiredFieldValidatorFacilityCode;
		private RequiredFieldValidator _RequiredFieldValidatorIdOffset;
		/// <summary>
		/// Range validators are typed Integer with a maximum of 2147483647. The ID offset minimum
		/// stays 0, while the facility code minimum is switched at runtime between 0 and -1.
		/// </summary>
		private RangeValidator _RangeValidatorIdOffset;
		private RangeValidator _RangeValidatorFacilityCode;
		/// <summary>
		/// Toggles whether a facility code is stored; its CheckedChanged handler rewrites the
		/// facility code text and validator minimum.
		/// </summary>
		private CheckBox _CheckBoxFacilityCode;
		private HelpProvider helpProvider1;
		private CheckBox _CheckBox6;
		private CheckBox _CheckBox1;
		#endregion

		#region Public Constructors

		/// <summary>
		/// Contructor for this object.
		/// </summary>
		[Localizable(false)]
		public CardFormatProperties(CardFormat cardFormat)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// The base class works with the edited object through _AccessObject; the typed field
			// below refers to the same object.
			_AccessObject = cardFormat; 

			_CardFormat = cardFormat;

			// setup the help  
			helpProvider1.HelpNamespace = Application.StartupPath + @"\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";
		}

		/// <summary>
		/// Contructor for this object.
		/// </summary>
		[Localizable(false)]
		public CardFormatProperties(CardFormat cardFormat,bool isEditMode)
		{			
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			_AccessObject = cardFormat; 

			_CardFormat = cardFormat;

			// setup the help  
			helpProvider1.HelpNamespace = Application.StartupPath + @"\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";

			// Set after InitializeComponent; the one-argument constructor leaves IsEditMode at
			// whatever PropertiesBase gives it.
			IsEditMode = isEditMode;
		}
		#endregion

		#region Private Methods

		/// <summary>
		/// Load Wiegand Control Flag
		/// </summary>
		private void LoadWiegandControlFlag()
		{	
			// Each box i takes entry i of WiegandControlFlag: its name, its ID as Tag and its
			// description as tooltip. A box is checked when Value8 AND the ID is above 0. For
			// example, Value8 = 5 with IDs 1, 2 and 4 checks the first and third boxes. Fewer than
			// six entries throws, which lands in the catch below.
			try
			{
				// Manual Control Flag
				_CheckBox1.Text = LookupTable.WiegandControlFlag[0].Name;
				// Storing the ID in Tag lets GetWiegandControlFlag rebuild the bit mask without
				// reading the lookup table again.
				_CheckBox1.Tag = LookupTable.WiegandControlFlag[0].ID;
				_CheckBox1.Checked = ((_CardFormat.Value8 & Convert.ToInt32(LookupTable.WiegandControlFlag[0].ID)) > 0);
				_ToolTip.SetToolTip(_CheckBox1, LookupTable.WiegandControlFlag[0].Description);
				
				// Manual Forward
				_CheckBox2.Text = LookupTable.WiegandControlFlag[1].Name;
				_CheckBox2.Tag = LookupTable.WiegandControlFlag[1].ID;
				_CheckBox2.Checked = ( (_CardFormat.Value8 & Convert.ToInt32(LookupTable.WiegandControlFlag[1].ID)) > 0);
				_ToolTip.SetToolTip(_CheckBox2, LookupTable.WiegandControlFlag[1].Description);  

				// Manual Backward
				_CheckBox3.Text = LookupTable.WiegandControlFlag[2].Name;
				_CheckBox3.Tag = LookupTable.WiegandControlFlag[2].ID;
				_CheckBox3.Checked = ( (_CardFormat.Value8 & Convert.ToInt32(LookupTable.WiegandControlFlag[2].ID)) > 0);
				_ToolTip.SetToolTip(_CheckBox3, LookupTable.WiegandControlFlag[2].Description);
			
				// Custom Interdigit
				_CheckBox4.Visible = true;
				// Boxes 4 to 6 are made visible again here because LoadMT2ControlFlag hides them.
				_CheckBox4.Text = LookupTable.WiegandControlFlag[3].Name;
				_CheckBox4.Tag = LookupTable.WiegandControlFlag[3].ID;
				_CheckBox4.Checked = ( (_CardFormat.Value8 & Convert.ToInt32(LookupTable.WiegandControlFlag[3].ID)) > 0);
				_ToolTip.SetToolTip(_CheckBox4, LookupTable.WiegandControlFlag[3].Description);

				// Suppress LSB
				_CheckBox5.Visible = true;
				_CheckBox5.Text = LookupTable.WiegandControlFlag[4].Name;
				_CheckBox5.Tag = LookupTable.WiegandControlFlag[4].ID;
				_CheckBox5.Checked = ( (_CardFormat.Value8 & Convert.ToInt32(LookupTable.WiegandControlFlag[4].ID)) > 0);
				_ToolTip.SetToolTip(_CheckBox5, LookupTable.WiegandControlFlag[4].Description);

				// Supress MSB
				_CheckBox6.Visible = true;
				_CheckBox6.Text = LookupTable.WiegandControlFlag[5].Name;
				_CheckBox6.Tag = LookupTable.WiegandControlFlag[5].ID;
				_CheckBox6.Checked = ( (_CardFormat.Value8 & Convert.ToInt32(LookupTable.WiegandControlFlag[5].ID)) > 0);
				_ToolTip.SetToolTip(_CheckBox6, LookupTable.WiegandControlFlag[5].Description);
			}
			catch(Exception wcfException)
			{
				// The failure is traced and wrapped in a ReadDataException. It is rethrown only
				// when the application handler's Handle returns true; otherwise the checkboxes
				// keep whatever was set before the failure.
				wcfException.WriteToTrace();

				ReadDataException exception = new ReadDataException(wcfException,Constant.ExceptionFailAccessBoRead,this.GetType().Name);

				if(AppContext.One.ExHandler.Handle(exception))
				{
					throw exception;
				}
			}
		}
		
		/// <summary>
		/// Load MT2 Control Flag
		/// </summary>
		private void LoadMT2ControlFlag()
		{	
			// Only the first two MT2ControlFlag entries are applied. Boxes 3 to 6 are hidden but
			// keep their previous Checked state and Tag, which is harmless because
			// GetMT2ControlFlag reads only boxes 1 and 2.
			try
			{
				// Backward Parity
				_CheckBox1.Text = LookupTable.MT2ControlFlag[0].Name;
				_CheckBox1.Tag = LookupTable.MT2ControlFlag[0].ID;
				_CheckBox1.Checked = ((_CardFormat.Value8 & Convert.ToInt32(LookupTable.MT2ControlFlag[0].ID)) > 0);
				_ToolTip.SetToolTip(_CheckBox1, LookupTable.MT2ControlFlag[0].Description);

				// Six-Bit Character
				_CheckBox2.Text = LookupTable.MT2ControlFlag[1].Name;
				_CheckBox2.Tag = LookupTable.MT2ControlFlag[1].ID;
				_CheckBox2.Checked = ((_CardFormat.Value8 & Convert.ToInt32(LookupTable.MT2ControlFlag[1].ID)) > 0);
				_ToolTip.SetToolTip(_CheckBox2, LookupTable.MT2ControlFlag[1].Description);

				// Not used
				_CheckBox3.Visible = false;
				// Not used
				_CheckBox4.Visible = false;
				// Not used
				_CheckBox5.Visible = false;
				// Not used
				_CheckBox6.Visible = false;
			}
			catch(Exception mt2Exception)
			{
				mt2Exception.WriteToTrace();

				ReadDataException exception = new ReadDataException(mt2Exception,Constant.ExceptionFailAccessBoRead,this.GetType().Name);

				if(AppContext.One.ExHandler.Handle(exception))
				{
					throw exception;
				}
			}
		}
		
		/// <summary>
		/// Get Wiegand Control Flag
		/// </summary>
		private int GetWiegandControlFlag()
		{
			// ORs together the Tag values of the checked boxes. For example, boxes 1 and 3 checked
			// with Tags 1 and 4 give 1 | 4 = 5; no box checked gives 0.
			int controlFlag = 0;
			
			if(_CheckBox1.Checked)
			{
				controlFlag |= Convert.ToInt32(_CheckBox1.Tag);
			}

			if(_CheckBox2.Checked)
			{
				controlFlag |= Convert.ToInt32(_CheckBox2.Tag);
			}

			if(_CheckBox3.Checked)
			{
				controlFlag |= Convert.ToInt32(_CheckBox3.Tag);
			}

			if(_CheckBox4.Checked)
			{
				controlFlag |= Convert.ToInt32(_CheckBox4.Tag);
			}

			if(_CheckBox5.Checked)
			{
				controlFlag |= Convert.ToInt32(_CheckBox5.Tag);
			}

			if(_CheckBox6.Checked)
			{
				controlFlag |= Convert.ToInt32(_CheckBox6.Tag);
			}

			return controlFlag;
		}

		/// <summary>
		/// Get Magnetic Stripe  Control Flag
		/// </summary>
		private int GetMT2ControlFlag()
		{
			// Same OR scheme as the Wiegand version, limited to the two boxes the MT2 layout
			// shows.
			int controlFlag = 0;
			
			if(_CheckBox1.Checked)
			{
				controlFlag |= Convert.ToInt32(_CheckBox1.Tag);
			}

			if(_CheckBox2.Checked)
			{
				controlFlag |= Convert.ToInt32(_CheckBox2.Tag);
			}

			return controlFlag;
		}

		/// <summary>
		/// Get the control flags.
		/// </summary>
		/// <returns>control flags</returns>
		private int GetControlFlags()
		{
			// Chooses the Value8 to save. For functions 0 (none) and 3 (not used) the stored value
			// is returned unchanged, so their flags survive a save. Functions 1 and 2 are rebuilt
			// from the checkboxes, and any other selected value returns 0.
			int controlFlags = 0;

			// get value based on Card Format Function
			int function = Convert.ToInt16(_ComboBoxCardFormatFunction.SelectedValue);

			switch (function)
			{
				// None
				case FORMAT_NONE :
					controlFlags = _CardFormat.Value8;
					break;
				// Wiegand
				case FORMAT_WIEGAND :
					controlFlags = GetWiegandControlFlag();
					break;
					// Magnetic Stripe
				case FORMAT_MAG_STRIPE :
					controlFlags = GetMT2ControlFlag();
					break;
					// Not Used
				case FORMAT_NOT_USED :
					controlFlags = _CardFormat.Value8;
					break;
			}

			return controlFlags;
		}

		/// <summary>
		/// Enables and shows or disables and hides the fields.
		/// </summary>
		private void SetFields(bool state)
		{
			// Toggles both Enabled and Visible on all value boxes, their labels and the six
			// checkboxes. The Wiegand and MT2 cases call this with true and then adjust individual
			// controls afterwards.
			_TextBoxValue9.Enabled = state;
			_TextBoxValue10.Enabled = state;
			_TextBoxValue11.Enabled = state;
			_TextBoxValue12.Enabled = state;
			_TextBoxValue13.Enabled = state;
			_TextBoxValue14.Enabled = state;
			_TextBoxValue15.Enabled = state;
			_TextBoxValue16.Enabled = state;
			_TextBoxValue17.Enabled = state;
			_TextBoxValue18.Enabled = state;
			_TextBoxValue19.Enabled = state;
			
			_CheckBox1.Enabled = state;
			_CheckBox2.Enabled = state;
			_CheckBox3.Enabled = state;
			_CheckBox4.Enabled = state;
			_CheckBox5.Enabled = state;
			_CheckBox6.Enabled = state;

			_LabelValue9.Visible = state;
			_LabelValue10.Visible = state;
			_LabelValue11.Visible = state;
			_LabelValue12.Visible = state;
			_LabelValue13.Visible = state;
			_LabelValue14.Visible = state;
			_LabelValue15.Visible = state;
			_LabelValue16.Visible = state;
			_LabelValue17.Visible = state;
			_LabelValue18.Visible = state;
			_LabelValue19.Visible = state;

			_TextBoxValue9.Visible = state;
			_TextBoxValue10.Visible = state;
			_TextBoxValue11.Visible = state;
			_TextBoxValue12.Visible = state;
			_TextBoxValue13.Visible = state;
			_TextBoxValue14.Visible = state;
			_TextBoxValue15.Visible = state;
			_TextBoxValue16.Visible = state;
			_TextBoxValue17.Visible = state;
			_TextBoxValue18.Visible = state;
			_TextBoxValue19.Visible = state;

			_CheckBox1.Visible = state;
			_CheckBox2.Visible = state;
			_CheckBox3.Visible = state;
			_CheckBox4.Visible = state;
			_CheckBox5.Visible = state;
			_CheckBox6.Visible = state;
		}

		/// <summary>
		/// Sets the default values of the fields.
		/// </summary>
		private void SetDefaults()
		{
			// Resets only the value boxes; the facility code, ID offset and checkbox states are
			// left as they are.
			_TextBoxValue9.Text = (DEFAULT_VALUE);
			_TextBoxValue10.Text = (DEFAULT_VALUE);
			_TextBoxValue11.Text = (DEFAULT_VALUE);
			_TextBoxValue12.Text = (DEFAULT_VALUE);
			_TextBoxValue13.Text = (DEFAULT_VALUE);
			_TextBoxValue14.Text = (DEFAULT_VALUE);
			_TextBoxValue15.Text = (DEFAULT_VALUE);
			_TextBoxValue16.Text = (DEFAULT_VALUE);
			_TextBoxValue17.Text = (DEFAULT_VALUE);
			_TextBoxValue18.Text = (DEFAULT_VALUE);
			_TextBoxValue19.Text = (DEFAULT_VALUE);
		}

		/// <summary>
		/// Validates that value.
		/// </summary>
		/// <param name="validateTextBox"></param>
		/// <param name="min"></param>
		/// <param name="max"></param>
		private static bool IsValid(TextBox validateTextBox, Int16 min, Int16 max)
		{
			// Parses the trimmed text with Convert.ToInt16. Empty or non-numeric text, or a number
			// beyond the Int16 range such as "40000", throws and gives false. A parsed number
			// outside min..max, such as "-5" with min 0, also gives false.
			bool valid = true;

			try
			{
				Int16 validateValue = Convert.ToInt16(validateTextBox.Text.Trim());
				
				// validate the number.
				if ((validateValue < min) || (validateValue > max))
				{
					valid = false;
				}
			}
			catch
			{
				valid = false;
			}
 
			return valid;
		}

		/// <summary>
		/// Configures the properties - error message when we validate.
		/// </summary>
		/// <param name="validateTextBox"></param>
		/// <param name="validator"></param>
		private bool ValidateDefault(TextBox validateTextBox, CustomValidator validator)
		{
			// On failure, the validator's error message is filled from the range format resource
			// with 0 and 32767 before false is returned. If an exception occurs after IsValid,
			// such as in string.Format, valid already holds the IsValid result when the handler
			// and HandleValidationDialogError run.
			bool valid = true;

			try
			{
				valid = IsValid(validateTextBox, VALIDATOR_MIN, VALIDATOR_MAX);
				if (!valid)
				{
					validator.ErrorMessage = string.Format(ResConstants.ValidateCardFormatRangeDefault, VALIDATOR_MIN, VALIDATOR_MAX);
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);				
				HandleValidationDialogError();
			}
			return valid;
		}

		#endregion
		#region Protected Methods
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Disposes the designer container only on an explicit dispose, then lets the base
			// class release its own resources.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// LoadControls
		/// </summary>
		protected override void LoadControls()
		{
			// The combo box is filled and its selection set before the value boxes are filled. The
			// selection raises SelectedIndexChanged, which builds the layout and the checkboxes
			// from Value8. The stored values written afterwards then replace any defaults that
			// handler put in the boxes.
			try
			{
				// load textboxes
				_TextBoxName.Text = _CardFormat.Name;
				_TextBoxDescription.Text = _CardFormat.Description;
				checkBoxActive.Checked = _CardFormat.Active;

				// load combo box
				LookupTable.SetLookupTableToCombobox(_ComboBoxCardFormatFunction,LookupTable.CardFormatFunction);
				// -1 means no function is stored, so the second lookup entry (index 1) is selected
				// instead.
				if(_CardFormat.Function_ID!=-1)
				{
					_ComboBoxCardFormatFunction.SelectedValue = _CardFormat.Function_ID;
				}
				else
				{
					_ComboBoxCardFormatFunction.SelectedIndex=1;
				}

				// _TextBoxFacilityCode
				_TextBoxFacilityCode.Text = _CardFormat.FacilityCode.ToString();

				// _CheckBoxFacilityCode
				_CheckBoxFacilityCode.CheckedChanged -= _CheckBoxFacilityCode_CheckedChanged;
				// The handler was detached just above, so setting Checked here does not overwrite
				// the loaded FacilityCode with "0" or "-1". Visibility and the validator minimum
				// are set by hand instead.
				_CheckBoxFacilityCode.Checked = (_CardFormat.FacilityCode != -1);
				if (_CheckBoxFacilityCode.Checked)
				{
					_RangeValidatorFacilityCode.MinimumValue = "0";
					_TextBoxFacilityCode.Visible = true;
				}
				else
				{
					_RangeValidatorFacilityCode.MinimumValue = DEFAULT_NO_FACILITY_CODE;
					_TextBoxFacilityCode.Visible = false;
				}
				// Reattached so later user toggles go through
				// _CheckBoxFacilityCode_CheckedChanged.
				_CheckBoxFacilityCode.CheckedChanged += _CheckBoxFacilityCode_CheckedChanged;

				_TextBoxIDOffset.Text = _CardFormat.Cardholder_ID_Offset.ToString();
				_TextBoxValue9.Text = _CardFormat.Value9.ToString();
				_TextBoxValue10.Text = _CardFormat.Value10.ToString();
				_TextBoxValue11.Text = _CardFormat.Value11.ToString();
				_TextBoxValue12.Text = _CardFormat.Value12.ToString();
				_TextBoxValue13.Text = _CardFormat.Value13.ToString();
				_TextBoxValue14.Text = _CardFormat.Value14.ToString();
				_TextBoxValue15.Text = _CardFormat.Value15.ToString();
				_TextBoxValue16.Text = _CardFormat.Value16.ToString();
				_TextBoxValue17.Text = _CardFormat.Value17.ToString();
				_TextBoxValue18.Text = _CardFormat.Value18.ToString();
				_TextBoxValue19.Text = _CardFormat.Value19.ToString();
			}
			catch (IDDataException infEx)
			{
				// Data-layer exceptions go straight to the handler and are rethrown unchanged with
				// throw;. Any other exception is wrapped in an AccessUIException first.
				if (AppContext.One.ExHandler.Handle(infEx))
				{
					throw;
				}
			}
			catch (Exception ex)
			{
				// trace
				ex.WriteToTrace();

				AccessUIException exception = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);

				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw exception;
				}
			}
		}
	
		/// <summary>
		/// GetControls
		/// </summary>
		protected override void GetControls()
		{
			// Every Convert call throws on empty or non-numeric text, so this relies on the
			// validators having passed. A failure midway leaves the earlier properties already
			// written to the object. Value9 to Value19 must fit Int16, while the facility code and
			// ID offset are Int32.
			try
			{
				// load textboxes
				_CardFormat.Name = _TextBoxName.Text.Trim();
				_CardFormat.Description = _TextBoxDescription.Text.Trim();
				_CardFormat.Active = checkBoxActive.Checked;

				// retrieve the combo box
				_CardFormat.Function_ID = (Convert.ToInt16(_ComboBoxCardFormatFunction.SelectedValue));

				_CardFormat.FacilityCode = (Convert.ToInt32(_TextBoxFacilityCode.Text.Trim()));
				_CardFormat.Cardholder_ID_Offset	= (Convert.ToInt32(_TextBoxIDOffset.Text.Trim()));
				// GetControlFlags reads the current combo selection and checkboxes, so Value8
				// reflects the function just stored in Function_ID.
				_CardFormat.Value8 = GetControlFlags();
				_CardFormat.Value9 = (Convert.ToInt16(_TextBoxValue9.Text.Trim()));
				_CardFormat.Value10 = (Convert.ToInt16(_TextBoxValue10.Text.Trim()));
				_CardFormat.Value11 = (Convert.ToInt16(_TextBoxValue11.Text.Trim()));
				_CardFormat.Value12 = (Convert.ToInt16(_TextBoxValue12.Text.Trim()));
				_CardFormat.Value13 = (Convert.ToInt16(_TextBoxValue13.Text.Trim()));
				_CardFormat.Value14 = (Convert.ToInt16(_TextBoxValue14.Text.Trim()));
				_CardFormat.Value15 = (Convert.ToInt16(_TextBoxValue15.Text.Trim()));
				_CardFormat.Value16 = (Convert.ToInt16(_TextBoxValue16.Text.Trim()));
				_CardFormat.Value17 = (Convert.ToInt16(_TextBoxValue17.Text.Trim()));
				_CardFormat.Value18 = (Convert.ToInt16(_TextBoxValue18.Text.Trim()));
				_CardFormat.Value19 = (Convert.ToInt16(_TextBoxValue19.Text.Trim()));
			}
			catch (Exception ex)
			{
				// trace
				ex.WriteToTrace();

				// Wrapped as a save failure and rethrown only if the handler's Handle returns
				// true; otherwise the method returns with the object partly updated.
				AccessUIException exception = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);

				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw exception;
				}
			}
		}

		#endregion
		#region Event Handlers
		/// <summary>
		/// Adjust the controls accordingly.
		/// </summary>
		private void _ComboBoxCardFormatFunction_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Assumes the combo items are IDNameDescriptionLookupTable entries as loaded by
			// SetLookupTableToCombobox. A different item type fails the cast and lands in the
			// catch below.
			try
			{ 
				// set description
				if (_ComboBoxCardFormatFunction.SelectedIndex != -1)
				{
					IDNameDescriptionLookupTable item = (IDNameDescriptionLookupTable) _ComboBoxCardFormatFunction.SelectedItem;
					_ToolTip.SetToolTip(_ComboBoxCardFormatFunction, item.Description);
				}

				// get value	
				int function = Convert.ToInt16(_ComboBoxCardFormatFunction.SelectedValue);
			
				// Function 0 and function 3 disable the fields and drop the flags tab. Function 1
				// shows all eleven value boxes and six flags, while function 2 shows eight value
				// boxes and two flags.
				switch (function)
				{
					// None
					case FORMAT_NONE :
						// Hiding and zeroing the values means a save stores 0 for Value9 to
						// Value19. The Contains check keeps Remove from being called on a page
						// that is already gone.
						SetFields(false);
						SetDefaults();
						if (_TabControlProperties.TabPages.Contains(_TabPageControlFlags))
						{
							_TabControlProperties.TabPages.Remove(_TabPageControlFlags);
						}
						break;

						// Wiegand
					case FORMAT_WIEGAND :
						SetFields(true);
						_LabelValue9.Text = ResConstants.CardFormatPropertiesWiegandCFValue9;
						_LabelValue10.Text = ResConstants.CardFormatPropertiesWiegandCFValue10;
						_LabelValue11.Text = ResConstants.CardFormatPropertiesWiegandCFValue11;
						_LabelValue12.Text = ResConstants.CardFormatPropertiesWiegandCFValue12;
						_LabelValue13.Text = ResConstants.CardFormatPropertiesWiegandCFValue13;
						_LabelValue14.Text = ResConstants.CardFormatPropertiesWiegandCFValue14;
						_LabelValue15.Text = ResConstants.CardFormatPropertiesWiegandCFValue15;
						_LabelValue16.Text = ResConstants.CardFormatPropertiesWiegandCFValue16;
						_LabelValue17.Text = ResConstants.CardFormatPropertiesWiegandCFValue17;
						_LabelValue18.Text = ResConstants.CardFormatPropertiesWiegandCFValue18;
						_LabelValue19.Text = ResConstants.CardFormatPropertiesWiegandCFValue19;

						_ToolTip.SetToolTip(_TextBoxValue9, ResConstants.ToolTipCardFormatWiegandCFValue9);
						_ToolTip.SetToolTip(_TextBoxValue10, ResConstants.ToolTipCardFormatWiegandCFValue10);
						_ToolTip.SetToolTip(_TextBoxValue11, ResConstants.ToolTipCardFormatWiegandCFValue11);
						_ToolTip.SetToolTip(_TextBoxValue12, ResConstants.ToolTipCardFormatWiegandCFValue12);
						_ToolTip.SetToolTip(_TextBoxValue13, ResConstants.ToolTipCardFormatWiegandCFValue13);
						_ToolTip.SetToolTip(_TextBoxValue14, ResConstants.ToolTipCardFormatWiegandCFValue14);
						_ToolTip.SetToolTip(_TextBoxValue15, ResConstants.ToolTipCardFormatWiegandCFValue15);
						_ToolTip.SetToolTip(_TextBoxValue16, ResConstants.ToolTipCardFormatWiegandCFValue16);
						_ToolTip.SetToolTip(_TextBoxValue17, ResConstants.ToolTipCardFormatWiegandCFValue17);
						_ToolTip.SetToolTip(_TextBoxValue18, ResConstants.ToolTipCardFormatWiegandCFValue18);
						_ToolTip.SetToolTip(_TextBoxValue19, ResConstants.ToolTipCardFormatWiegandCFValue19);

						// Boxes 17 to 19 are shown explicitly because the MT2 case hides them
						// after its own SetFields(true).
						_LabelValue17.Visible = true;
						_TextBoxValue17.Visible = true;
						_LabelValue18.Visible = true;
						_TextBoxValue18.Visible = true;
						_LabelValue19.Visible = true;
						_TextBoxValue19.Visible = true;
						
						// The checkboxes are loaded from the stored Value8 again on every switch
						// to Wiegand, so flag changes made under another function are not carried
						// over.
						LoadWiegandControlFlag();
						// Inserted only when absent so switching between Wiegand and MT2 does not
						// add the page twice.
						if (!_TabControlProperties.TabPages.Contains(_TabPageControlFlags))
						{
							_TabControlProperties.TabPages.Insert(INSERT_INDEX, _TabPageControlFlags);
						}
						break;

						// Magnetic Stripe
					case FORMAT_MAG_STRIPE :
						SetFields(true);
					
						_LabelValue9.Text = ResConstants.CardFormatPropertiesMT2CFValue9;
						_LabelValue10.Text = ResConstants.CardFormatPropertiesMT2CFValue10;
						_LabelValue11.Text = ResConstants.CardFormatPropertiesMT2CFValue11;
						_LabelValue12.Text = ResConstants.CardFormatPropertiesMT2CFValue12;
						_LabelValue13.Text = ResConstants.CardFormatPropertiesMT2CFValue13;
						_LabelValue14.Text = ResConstants.CardFormatPropertiesMT2CFValue14;
						_LabelValue15.Text = ResConstants.CardFormatPropertiesMT2CFValue15;
						_LabelValue16.Text = ResConstants.CardFormatPropertiesMT2CFValue16;

						_ToolTip.SetToolTip(_TextBoxValue9, ResConstants.ToolTipCardFormatMT2CFValue9);
						_ToolTip.SetToolTip(_TextBoxValue10, ResConstants.ToolTipCardFormatMT2CFValue10);
						_ToolTip.SetToolTip(_TextBoxValue11, ResConstants.ToolTipCardFormatMT2CFValue11);
						_ToolTip.SetToolTip(_TextBoxValue12, ResConstants.ToolTipCardFormatMT2CFValue12);
						_ToolTip.SetToolTip(_TextBoxValue13, ResConstants.ToolTipCardFormatMT2CFValue13);
						_ToolTip.SetToolTip(_TextBoxValue14, ResConstants.ToolTipCardFormatMT2CFValue14);
						_ToolTip.SetToolTip(_TextBoxValue15, ResConstants.ToolTipCardFormatMT2CFValue15);
						_ToolTip.SetToolTip(_TextBoxValue16, ResConstants.ToolTipCardFormatMT2CFValue16);

						// none these fields.
						_LabelValue17.Visible = false;
						// The MT2 layout has no Value17 to Value19. Setting their text to "0"
						// makes GetControls store 0 and keeps their validators passing while
						// hidden.
						_TextBoxValue17.Visible = false;
						_TextBoxValue17.Text = DEFAULT_VALUE; 
						_LabelValue17.Text = String.Empty;

						_LabelValue18.Visible = false;
						_TextBoxValue18.Visible = false;
						_TextBoxValue18.Text = DEFAULT_VALUE; 
						_LabelValue18.Text = String.Empty;

						_LabelValue19.Visible = false;
						_TextBoxValue19.Visible = false;
						_TextBoxValue19.Text = DEFAULT_VALUE; 
						_LabelValue19.Text = String.Empty;

						// Loaded after the layout changes so the checkbox visibility set by
						// LoadMT2ControlFlag is the final state.
						LoadMT2ControlFlag();
						if (!_TabControlProperties.TabPages.Contains(_TabPageControlFlags))
						{
							_TabControlProperties.TabPages.Insert(INSERT_INDEX, _TabPageControlFlags);
						}
						break;

						// Not Used
					case FORMAT_NOT_USED :
						// Same handling as function 0: fields hidden and zeroed, flags tab
						// removed, and Value8 left unchanged by GetControlFlags.
						SetFields(false);
						SetDefaults();
						if (_TabControlProperties.TabPages.Contains(_TabPageControlFlags))
						{
							_TabControlProperties.TabPages.Remove(_TabPageControlFlags);
						}
						break;
				}
			}
			catch (Exception ex)
			{
				// Errors are passed to the application handler and then to
				// HandlePropertiesDialogError instead of leaving the event handler.
				AppContext.One.ExHandler.Handle(ex);				
				HandlePropertiesDialogError();
			}
		}
		#endregion

		private void _CheckBoxFacilityCode_CheckedChanged(object sender, EventArgs e)
		{
			// Checking resets the code to "0" with a minimum of 0. Unchecking writes "-1", lowers
			// the minimum to -1 so that value validates, and hides the box, so GetControls stores
			// -1. Either toggle discards the code that was typed before.
			if (_CheckBoxFacilityCode.Checked)
			{
				_RangeValidatorFacilityCode.MinimumValue = "0";
				_TextBoxFacilityCode.Text = "0";
				_TextBoxFacilityCode.Visible = true;
			}
			else
			{
				_RangeValidatorFacilityCode.MinimumValue = DEFAULT_NO_FACILITY_CODE;
				_TextBoxFacilityCode.Text = DEFAULT_NO_FACILITY_CODE;
				_TextBoxFacilityCode.Visible = false;
			}
		}

		private void _CustomValidatorValue9_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			// All eleven handlers share ValidateDefault; each passes its own text box and
			// validator so the error message lands on the right validator.
			e.Valid = ValidateDefault(_TextBoxValue9, _CustomValidatorValue9);
		}

		private void _CustomValidatorValue10_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue10, _CustomValidatorValue10);
		}

		private void _CustomValidatorValue11_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue11, _CustomValidatorValue11);
		}

		private void _CustomValidatorValue12_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue12, _CustomValidatorValue12);
		}

		private void _CustomValidatorValue13_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue13, _CustomValidatorValue13);
		}

		private void _CustomValidatorValue14_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue14, _CustomValidatorValue14);
		}

		private void _CustomValidatorValue15_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue15, _CustomValidatorValue15);
		}

		private void _CustomValidatorValue16_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue16, _CustomValidatorValue16);
		}

		private void _CustomValidatorValue17_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue17, _CustomValidatorValue17);
		}

		private void _CustomValidatorValue18_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue18, _CustomValidatorValue18);
		}

		private void _CustomValidatorValue19_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			e.Valid = ValidateDefault(_TextBoxValue19, _CustomValidatorValue19);
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(CardFormatProperties));
			_ComboBoxCardFormatFunction = new ComboBox();
			_TextBoxValue19 = new TextBox();
			_TextBoxValue18 = new TextBox();
			_TextBoxValue17 = new TextBox();
			_TextBoxValue16 = new TextBox();
			_TextBoxValue15 = new TextBox();
			_LabelValue19 = new Label();
			_LabelValue18 = new Label();
			_LabelValue17 = new Label();
			_LabelValue16 = new Label();
			_LabelValue15 = new Label();
			_TextBoxValue14 = new TextBox();
			_TextBoxValue13 = new TextBox();
			_TextBoxValue12 = new TextBox();
			_TextBoxValue11 = new TextBox();
			_LabelValue14 = new Label();
			_LabelValue13 = new Label();
			_LabelValue12 = new Label();
			_LabelValue11 = new Label();
			_TextBoxIDOffset = new TextBox();
			_LabelIDOffset = new Label();
			_TextBoxFacilityCode = new TextBox();
			_TextBoxValue9 = new TextBox();
			_TextBoxValue10 = new TextBox();
			_LabelValue9 = new Label();
			_LabelValue10 = new Label();
			_LabelCardFormatFunction = new Label();
			_TabPageControlFlags = new TabPage();
			_CheckBox5 = new CheckBox();
			_CheckBox4 = new CheckBox();
			_CheckBox3 = new CheckBox();
			_CheckBox2 = new CheckBox();
			_CheckBox1 = new CheckBox();
			checkBoxActive = new CheckBox();
			_RequiredFieldValidatorValue9 = new RequiredFieldValidator();
			_RequiredFieldValidator10 = new RequiredFieldValidator();
			_RequiredFieldValidator11 = new RequiredFieldValidator();
			_RequiredFieldValidator12 = new RequiredFieldValidator();
			_RequiredFieldValidator13 = new RequiredFieldValidator();
			_RequiredFieldValidator14 = new RequiredFieldValidator();
			_RequiredFieldValidator15 = new RequiredFieldValidator();
			_RequiredFieldValidator16 = new RequiredFieldValidator();
			_RequiredFieldValidator18 = new RequiredFieldValidator();
			_RequiredFieldValidator19 = new RequiredFieldValidator();
			_RequiredFieldValidator17 = new RequiredFieldValidator();
			_CustomValidatorValue9 = new CustomValidator();
			_CustomValidatorValue10 = new CustomValidator();
			_CustomValidatorValue11 = new CustomValidator();
			_CustomValidatorValue12 = new CustomValidator();
			_CustomValidatorValue13 = new CustomValidator();
			_CustomValidatorValue14 = new CustomValidator();
			_CustomValidatorValue15 = new CustomValidator();
			_CustomValidatorValue16 = new CustomValidator();
			_CustomValidatorValue17 = new CustomValidator();
			_CustomValidatorValue18 = new CustomValidator();
			_CustomValidatorValue19 = new CustomValidator();
			_RequiredFieldValidatorFacilityCode = new RequiredFieldValidator();
			_RequiredFieldValidatorIdOffset = new RequiredFieldValidator();
			_RangeValidatorIdOffset = new RangeValidator();
			_RangeValidatorFacilityCode = new RangeValidator();
			_CheckBoxFacilityCode = new CheckBox();
			helpProvider1 = new HelpProvider();
			_CheckBox6 = new CheckBox();
			_TabControlProperties.SuspendLayout();
			_TabPageMain.SuspendLayout();
			((ISupportInitialize)(_FormValidator)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidatorName)).BeginInit();
			_TabPageControlFlags.SuspendLayout();
			((ISupportInitialize)(_RequiredFieldValidatorValue9)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator10)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator11)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator12)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator13)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator14)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator15)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator16)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator18)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator19)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidator17)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue9)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue10)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue11)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue12)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue13)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue14)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue15)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue16)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue17)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue18)).BeginInit();
			((ISupportInitialize)(_CustomValidatorValue19)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidatorFacilityCode)).BeginInit();
			((ISupportInitialize)(_RequiredFieldValidatorIdOffset)).BeginInit();
			((ISupportInitialize)(_RangeValidatorIdOffset)).BeginInit();
			((ISupportInitialize)(_RangeValidatorFacilityCode)).BeginInit();
			SuspendLayout();
			// 
			// _TabControlProperties
			// 
			_TabControlProperties.Controls.Add(_TabPageControlFlags);
			helpProvider1.SetHelpKeyword(_TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TabControlProperties, ((HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
			helpProvider1.SetShowHelp(_TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
			_TabControlProperties.Controls.SetChildIndex(_tabPagePermissions, 0);
			_TabControlProperties.Controls.SetChildIndex(_TabPageControlFlags, 0);
			_TabControlProperties.Controls.SetChildIndex(_TabPageMain, 0);
			// 
			// _TabPageMain
			// 
			_TabPageMain.Controls.Add(_CheckBoxFacilityCode);
			_TabPageMain.Controls.Add(checkBoxActive);
			_TabPageMain.Controls.Add(_ComboBoxCardFormatFunction);
			_TabPageMain.Controls.Add(_TextBoxValue19);
			_TabPageMain.Controls.Add(_TextBoxValue18);
			_TabPageMain.Controls.Add(_TextBoxValue17);
			_TabPageMain.Controls.Add(_TextBoxValue16);
			_TabPageMain.Controls.Add(_TextBoxValue15);
			_TabPageMain.Controls.Add(_LabelValue19);
			_TabPageMain.Controls.Add(_LabelValue18);
			_TabPageMain.Controls.Add(_LabelValue17);
			_TabPageMain.Controls.Add(_LabelValue16);
			_TabPageMain.Controls.Add(_LabelValue15);
			_TabPageMain.Controls.Add(_TextBoxValue14);
			_TabPageMain.Controls.Add(_TextBoxValue13);
			_TabPageMain.Controls.Add(_TextBoxValue12);
			_TabPageMain.Controls.Add(_TextBoxValue11);
			_TabPageMain.Controls.Add(_LabelValue14);
			_TabPageMain.Controls.Add(_LabelValue13);
			_TabPageMain.Controls.Add(_LabelValue12);
			_TabPageMain.Controls.Add(_LabelValue11);
			_TabPageMain.Controls.Add(_TextBoxIDOffset);
			_TabPageMain.Controls.Add(_LabelIDOffset);
			_TabPageMain.Controls.Add(_TextBoxFacilityCode);
			_TabPageMain.Controls.Add(_TextBoxValue9);
			_TabPageMain.Controls.Add(_TextBoxValue10);
			_TabPageMain.Controls.Add(_LabelValue9);
			_TabPageMain.Controls.Add(_LabelValue10);
			_TabPageMain.Controls.Add(_LabelCardFormatFunction);
			helpProvider1.SetHelpKeyword(_TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TabPageMain, ((HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
			helpProvider1.SetShowHelp(_TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
			resources.ApplyResources(_TabPageMain, "_TabPageMain");
			_TabPageMain.Controls.SetChildIndex(_LabelName, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelDescription, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxName, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxDescription, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelCardFormatFunction, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue10, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue9, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue10, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue9, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxFacilityCode, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelIDOffset, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxIDOffset, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue11, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue12, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue13, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue14, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue11, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue12, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue13, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue14, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue15, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue16, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue17, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue18, 0);
			_TabPageMain.Controls.SetChildIndex(_LabelValue19, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue15, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue16, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue17, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue18, 0);
			_TabPageMain.Controls.SetChildIndex(_TextBoxValue19, 0);
			_TabPageMain.Controls.SetChildIndex(_ComboBoxCardFormatFunction, 0);
			_TabPageMain.Controls.SetChildIndex(checkBoxActive, 0);
			_TabPageMain.Controls.SetChildIndex(_CheckBoxFacilityCode, 0);
			// 
			// _TextBoxDescription
			// 
			helpProvider1.SetHelpKeyword(_TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxDescription, ((HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
			helpProvider1.SetShowHelp(_TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
			// 
			// _TextBoxName
			// 
			helpProvider1.SetHelpKeyword(_TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxName, ((HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
			helpProvider1.SetShowHelp(_TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
			// 
			// _LabelImage
			// 
			helpProvider1.SetHelpKeyword(_LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelImage, ((HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
			helpProvider1.SetShowHelp(_LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
			// 
			// _LabelInstructions
			// 
			helpProvider1.SetHelpKeyword(_LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelInstructions, ((HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
			helpProvider1.SetShowHelp(_LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
			resources.ApplyResources(_LabelInstructions, "_LabelInstructions");
			// 
			// _ButtonCancel
			// 
			helpProvider1.SetHelpKeyword(_ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_ButtonCancel, ((HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
			helpProvider1.SetShowHelp(_ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
			// 
			// _ButtonOK
			// 
			helpProvider1.SetHelpKeyword(_ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_ButtonOK, ((HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
			helpProvider1.SetShowHelp(_ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
			// 
			// _LabelDescription
			// 
			helpProvider1.SetHelpKeyword(_LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelDescription, ((HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
			helpProvider1.SetShowHelp(_LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
			// 
			// _LabelName
			// 
			helpProvider1.SetHelpKeyword(_LabelName, resources.GetString("_LabelName.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelName, ((HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
			helpProvider1.SetShowHelp(_LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
			// 
			// _ComboBoxCardFormatFunction
			// 
			_ComboBoxCardFormatFunction.DropDownStyle = ComboBoxStyle.DropDownList;
			helpProvider1.SetHelpKeyword(_ComboBoxCardFormatFunction, resources.GetString("_ComboBoxCardFormatFunction.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_ComboBoxCardFormatFunction, ((HelpNavigator)(resources.GetObject("_ComboBoxCardFormatFunction.HelpNavigator"))));
			resources.ApplyResources(_ComboBoxCardFormatFunction, "_ComboBoxCardFormatFunction");
			_ComboBoxCardFormatFunction.Name = "_ComboBoxCardFormatFunction";
			helpProvider1.SetShowHelp(_ComboBoxCardFormatFunction, ((bool)(resources.GetObject("_ComboBoxCardFormatFunction.ShowHelp"))));
			_ToolTip.SetToolTip(_ComboBoxCardFormatFunction, resources.GetString("_ComboBoxCardFormatFunction.ToolTip"));
			_ComboBoxCardFormatFunction.SelectedIndexChanged += new EventHandler(_ComboBoxCardFormatFunction_SelectedIndexChanged);
			// 
			// _TextBoxValue19
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue19, resources.GetString("_TextBoxValue19.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue19, ((HelpNavigator)(resources.GetObject("_TextBoxValue19.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue19, "_TextBoxValue19");
			_TextBoxValue19.Name = "_TextBoxValue19";
			helpProvider1.SetShowHelp(_TextBoxValue19, ((bool)(resources.GetObject("_TextBoxValue19.ShowHelp"))));
			// 
			// _TextBoxValue18
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue18, resources.GetString("_TextBoxValue18.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue18, ((HelpNavigator)(resources.GetObject("_TextBoxValue18.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue18, "_TextBoxValue18");
			_TextBoxValue18.Name = "_TextBoxValue18";
			helpProvider1.SetShowHelp(_TextBoxValue18, ((bool)(resources.GetObject("_TextBoxValue18.ShowHelp"))));
			// 
			// _TextBoxValue17
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue17, resources.GetString("_TextBoxValue17.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue17, ((HelpNavigator)(resources.GetObject("_TextBoxValue17.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue17, "_TextBoxValue17");
			_TextBoxValue17.Name = "_TextBoxValue17";
			helpProvider1.SetShowHelp(_TextBoxValue17, ((bool)(resources.GetObject("_TextBoxValue17.ShowHelp"))));
			// 
			// _TextBoxValue16
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue16, resources.GetString("_TextBoxValue16.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue16, ((HelpNavigator)(resources.GetObject("_TextBoxValue16.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue16, "_TextBoxValue16");
			_TextBoxValue16.Name = "_TextBoxValue16";
			helpProvider1.SetShowHelp(_TextBoxValue16, ((bool)(resources.GetObject("_TextBoxValue16.ShowHelp"))));
			// 
			// _TextBoxValue15
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue15, resources.GetString("_TextBoxValue15.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue15, ((HelpNavigator)(resources.GetObject("_TextBoxValue15.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue15, "_TextBoxValue15");
			_TextBoxValue15.Name = "_TextBoxValue15";
			helpProvider1.SetShowHelp(_TextBoxValue15, ((bool)(resources.GetObject("_TextBoxValue15.ShowHelp"))));
			// 
			// _LabelValue19
			// 
			helpProvider1.SetHelpKeyword(_LabelValue19, resources.GetString("_LabelValue19.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue19, ((HelpNavigator)(resources.GetObject("_LabelValue19.HelpNavigator"))));
			resources.ApplyResources(_LabelValue19, "_LabelValue19");
			_LabelValue19.Name = "_LabelValue19";
			helpProvider1.SetShowHelp(_LabelValue19, ((bool)(resources.GetObject("_LabelValue19.ShowHelp"))));
			// 
			// _LabelValue18
			// 
			helpProvider1.SetHelpKeyword(_LabelValue18, resources.GetString("_LabelValue18.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue18, ((HelpNavigator)(resources.GetObject("_LabelValue18.HelpNavigator"))));
			resources.ApplyResources(_LabelValue18, "_LabelValue18");
			_LabelValue18.Name = "_LabelValue18";
			helpProvider1.SetShowHelp(_LabelValue18, ((bool)(resources.GetObject("_LabelValue18.ShowHelp"))));
			// 
			// _LabelValue17
			// 
			helpProvider1.SetHelpKeyword(_LabelValue17, resources.GetString("_LabelValue17.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue17, ((HelpNavigator)(resources.GetObject("_LabelValue17.HelpNavigator"))));
			resources.ApplyResources(_LabelValue17, "_LabelValue17");
			_LabelValue17.Name = "_LabelValue17";
			helpProvider1.SetShowHelp(_LabelValue17, ((bool)(resources.GetObject("_LabelValue17.ShowHelp"))));
			// 
			// _LabelValue16
			// 
			helpProvider1.SetHelpKeyword(_LabelValue16, resources.GetString("_LabelValue16.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue16, ((HelpNavigator)(resources.GetObject("_LabelValue16.HelpNavigator"))));
			resources.ApplyResources(_LabelValue16, "_LabelValue16");
			_LabelValue16.Name = "_LabelValue16";
			helpProvider1.SetShowHelp(_LabelValue16, ((bool)(resources.GetObject("_LabelValue16.ShowHelp"))));
			// 
			// _LabelValue15
			// 
			helpProvider1.SetHelpKeyword(_LabelValue15, resources.GetString("_LabelValue15.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue15, ((HelpNavigator)(resources.GetObject("_LabelValue15.HelpNavigator"))));
			resources.ApplyResources(_LabelValue15, "_LabelValue15");
			_LabelValue15.Name = "_LabelValue15";
			helpProvider1.SetShowHelp(_LabelValue15, ((bool)(resources.GetObject("_LabelValue15.ShowHelp"))));
			// 
			// _TextBoxValue14
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue14, resources.GetString("_TextBoxValue14.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue14, ((HelpNavigator)(resources.GetObject("_TextBoxValue14.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue14, "_TextBoxValue14");
			_TextBoxValue14.Name = "_TextBoxValue14";
			helpProvider1.SetShowHelp(_TextBoxValue14, ((bool)(resources.GetObject("_TextBoxValue14.ShowHelp"))));
			// 
			// _TextBoxValue13
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue13, resources.GetString("_TextBoxValue13.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue13, ((HelpNavigator)(resources.GetObject("_TextBoxValue13.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue13, "_TextBoxValue13");
			_TextBoxValue13.Name = "_TextBoxValue13";
			helpProvider1.SetShowHelp(_TextBoxValue13, ((bool)(resources.GetObject("_TextBoxValue13.ShowHelp"))));
			// 
			// _TextBoxValue12
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue12, resources.GetString("_TextBoxValue12.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue12, ((HelpNavigator)(resources.GetObject("_TextBoxValue12.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue12, "_TextBoxValue12");
			_TextBoxValue12.Name = "_TextBoxValue12";
			helpProvider1.SetShowHelp(_TextBoxValue12, ((bool)(resources.GetObject("_TextBoxValue12.ShowHelp"))));
			// 
			// _TextBoxValue11
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue11, resources.GetString("_TextBoxValue11.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue11, ((HelpNavigator)(resources.GetObject("_TextBoxValue11.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue11, "_TextBoxValue11");
			_TextBoxValue11.Name = "_TextBoxValue11";
			helpProvider1.SetShowHelp(_TextBoxValue11, ((bool)(resources.GetObject("_TextBoxValue11.ShowHelp"))));
			// 
			// _LabelValue14
			// 
			helpProvider1.SetHelpKeyword(_LabelValue14, resources.GetString("_LabelValue14.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue14, ((HelpNavigator)(resources.GetObject("_LabelValue14.HelpNavigator"))));
			resources.ApplyResources(_LabelValue14, "_LabelValue14");
			_LabelValue14.Name = "_LabelValue14";
			helpProvider1.SetShowHelp(_LabelValue14, ((bool)(resources.GetObject("_LabelValue14.ShowHelp"))));
			// 
			// _LabelValue13
			// 
			helpProvider1.SetHelpKeyword(_LabelValue13, resources.GetString("_LabelValue13.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue13, ((HelpNavigator)(resources.GetObject("_LabelValue13.HelpNavigator"))));
			resources.ApplyResources(_LabelValue13, "_LabelValue13");
			_LabelValue13.Name = "_LabelValue13";
			helpProvider1.SetShowHelp(_LabelValue13, ((bool)(resources.GetObject("_LabelValue13.ShowHelp"))));
			// 
			// _LabelValue12
			// 
			helpProvider1.SetHelpKeyword(_LabelValue12, resources.GetString("_LabelValue12.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue12, ((HelpNavigator)(resources.GetObject("_LabelValue12.HelpNavigator"))));
			resources.ApplyResources(_LabelValue12, "_LabelValue12");
			_LabelValue12.Name = "_LabelValue12";
			helpProvider1.SetShowHelp(_LabelValue12, ((bool)(resources.GetObject("_LabelValue12.ShowHelp"))));
			// 
			// _LabelValue11
			// 
			helpProvider1.SetHelpKeyword(_LabelValue11, resources.GetString("_LabelValue11.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue11, ((HelpNavigator)(resources.GetObject("_LabelValue11.HelpNavigator"))));
			resources.ApplyResources(_LabelValue11, "_LabelValue11");
			_LabelValue11.Name = "_LabelValue11";
			helpProvider1.SetShowHelp(_LabelValue11, ((bool)(resources.GetObject("_LabelValue11.ShowHelp"))));
			// 
			// _TextBoxIDOffset
			// 
			helpProvider1.SetHelpKeyword(_TextBoxIDOffset, resources.GetString("_TextBoxIDOffset.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxIDOffset, ((HelpNavigator)(resources.GetObject("_TextBoxIDOffset.HelpNavigator"))));
			resources.ApplyResources(_TextBoxIDOffset, "_TextBoxIDOffset");
			_TextBoxIDOffset.Name = "_TextBoxIDOffset";
			helpProvider1.SetShowHelp(_TextBoxIDOffset, ((bool)(resources.GetObject("_TextBoxIDOffset.ShowHelp"))));
			_ToolTip.SetToolTip(_TextBoxIDOffset, resources.GetString("_TextBoxIDOffset.ToolTip"));
			// 
			// _LabelIDOffset
			// 
			helpProvider1.SetHelpKeyword(_LabelIDOffset, resources.GetString("_LabelIDOffset.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelIDOffset, ((HelpNavigator)(resources.GetObject("_LabelIDOffset.HelpNavigator"))));
			resources.ApplyResources(_LabelIDOffset, "_LabelIDOffset");
			_LabelIDOffset.Name = "_LabelIDOffset";
			helpProvider1.SetShowHelp(_LabelIDOffset, ((bool)(resources.GetObject("_LabelIDOffset.ShowHelp"))));
			// 
			// _TextBoxFacilityCode
			// 
			helpProvider1.SetHelpKeyword(_TextBoxFacilityCode, resources.GetString("_TextBoxFacilityCode.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxFacilityCode, ((HelpNavigator)(resources.GetObject("_TextBoxFacilityCode.HelpNavigator"))));
			resources.ApplyResources(_TextBoxFacilityCode, "_TextBoxFacilityCode");
			_TextBoxFacilityCode.Name = "_TextBoxFacilityCode";
			helpProvider1.SetShowHelp(_TextBoxFacilityCode, ((bool)(resources.GetObject("_TextBoxFacilityCode.ShowHelp"))));
			_ToolTip.SetToolTip(_TextBoxFacilityCode, resources.GetString("_TextBoxFacilityCode.ToolTip"));
			// 
			// _TextBoxValue9
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue9, resources.GetString("_TextBoxValue9.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue9, ((HelpNavigator)(resources.GetObject("_TextBoxValue9.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue9, "_TextBoxValue9");
			_TextBoxValue9.Name = "_TextBoxValue9";
			helpProvider1.SetShowHelp(_TextBoxValue9, ((bool)(resources.GetObject("_TextBoxValue9.ShowHelp"))));
			// 
			// _TextBoxValue10
			// 
			helpProvider1.SetHelpKeyword(_TextBoxValue10, resources.GetString("_TextBoxValue10.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TextBoxValue10, ((HelpNavigator)(resources.GetObject("_TextBoxValue10.HelpNavigator"))));
			resources.ApplyResources(_TextBoxValue10, "_TextBoxValue10");
			_TextBoxValue10.Name = "_TextBoxValue10";
			helpProvider1.SetShowHelp(_TextBoxValue10, ((bool)(resources.GetObject("_TextBoxValue10.ShowHelp"))));
			// 
			// _LabelValue9
			// 
			helpProvider1.SetHelpKeyword(_LabelValue9, resources.GetString("_LabelValue9.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue9, ((HelpNavigator)(resources.GetObject("_LabelValue9.HelpNavigator"))));
			resources.ApplyResources(_LabelValue9, "_LabelValue9");
			_LabelValue9.Name = "_LabelValue9";
			helpProvider1.SetShowHelp(_LabelValue9, ((bool)(resources.GetObject("_LabelValue9.ShowHelp"))));
			// 
			// _LabelValue10
			// 
			helpProvider1.SetHelpKeyword(_LabelValue10, resources.GetString("_LabelValue10.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelValue10, ((HelpNavigator)(resources.GetObject("_LabelValue10.HelpNavigator"))));
			resources.ApplyResources(_LabelValue10, "_LabelValue10");
			_LabelValue10.Name = "_LabelValue10";
			helpProvider1.SetShowHelp(_LabelValue10, ((bool)(resources.GetObject("_LabelValue10.ShowHelp"))));
			// 
			// _LabelCardFormatFunction
			// 
			helpProvider1.SetHelpKeyword(_LabelCardFormatFunction, resources.GetString("_LabelCardFormatFunction.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_LabelCardFormatFunction, ((HelpNavigator)(resources.GetObject("_LabelCardFormatFunction.HelpNavigator"))));
			resources.ApplyResources(_LabelCardFormatFunction, "_LabelCardFormatFunction");
			_LabelCardFormatFunction.Name = "_LabelCardFormatFunction";
			helpProvider1.SetShowHelp(_LabelCardFormatFunction, ((bool)(resources.GetObject("_LabelCardFormatFunction.ShowHelp"))));
			// 
			// _TabPageControlFlags
			// 
			_TabPageControlFlags.BackColor = System.Drawing.Color.White;
			_TabPageControlFlags.Controls.Add(_CheckBox6);
			_TabPageControlFlags.Controls.Add(_CheckBox5);
			_TabPageControlFlags.Controls.Add(_CheckBox4);
			_TabPageControlFlags.Controls.Add(_CheckBox3);
			_TabPageControlFlags.Controls.Add(_CheckBox2);
			_TabPageControlFlags.Controls.Add(_CheckBox1);
			helpProvider1.SetHelpKeyword(_TabPageControlFlags, resources.GetString("_TabPageControlFlags.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_TabPageControlFlags, ((HelpNavigator)(resources.GetObject("_TabPageControlFlags.HelpNavigator"))));
			resources.ApplyResources(_TabPageControlFlags, "_TabPageControlFlags");
			_TabPageControlFlags.Name = "_TabPageControlFlags";
			helpProvider1.SetShowHelp(_TabPageControlFlags, ((bool)(resources.GetObject("_TabPageControlFlags.ShowHelp"))));
			// 
			// _CheckBox5
			// 
			helpProvider1.SetHelpKeyword(_CheckBox5, resources.GetString("_CheckBox5.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_CheckBox5, ((HelpNavigator)(resources.GetObject("_CheckBox5.HelpNavigator"))));
			resources.ApplyResources(_CheckBox5, "_CheckBox5");
			_CheckBox5.Name = "_CheckBox5";
			helpProvider1.SetShowHelp(_CheckBox5, ((bool)(resources.GetObject("_CheckBox5.ShowHelp"))));
			// 
			// _CheckBox4
			// 
			helpProvider1.SetHelpKeyword(_CheckBox4, resources.GetString("_CheckBox4.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_CheckBox4, ((HelpNavigator)(resources.GetObject("_CheckBox4.HelpNavigator"))));
			resources.ApplyResources(_CheckBox4, "_CheckBox4");
			_CheckBox4.Name = "_CheckBox4";
			helpProvider1.SetShowHelp(_CheckBox4, ((bool)(resources.GetObject("_CheckBox4.ShowHelp"))));
			// 
			// _CheckBox3
			// 
			helpProvider1.SetHelpKeyword(_CheckBox3, resources.GetString("_CheckBox3.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_CheckBox3, ((HelpNavigator)(resources.GetObject("_CheckBox3.HelpNavigator"))));
			resources.ApplyResources(_CheckBox3, "_CheckBox3");
			_CheckBox3.Name = "_CheckBox3";
			helpProvider1.SetShowHelp(_CheckBox3, ((bool)(resources.GetObject("_CheckBox3.ShowHelp"))));
			// 
			// _CheckBox2
			// 
			helpProvider1.SetHelpKeyword(_CheckBox2, resources.GetString("_CheckBox2.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_CheckBox2, ((HelpNavigator)(resources.GetObject("_CheckBox2.HelpNavigator"))));
			resources.ApplyResources(_CheckBox2, "_CheckBox2");
			_CheckBox2.Name = "_CheckBox2";
			helpProvider1.SetShowHelp(_CheckBox2, ((bool)(resources.GetObject("_CheckBox2.ShowHelp"))));
			// 
			// _CheckBox1
			// 
			helpProvider1.SetHelpKeyword(_CheckBox1, resources.GetString("_CheckBox1.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_CheckBox1, ((HelpNavigator)(resources.GetObject("_CheckBox1.HelpNavigator"))));
			resources.ApplyResources(_CheckBox1, "_CheckBox1");
			_CheckBox1.Name = "_CheckBox1";
			helpProvider1.SetShowHelp(_CheckBox1, ((bool)(resources.GetObject("_CheckBox1.ShowHelp"))));
			// 
			// checkBoxActive
			// 
			resources.ApplyResources(checkBoxActive, "checkBoxActive");
			helpProvider1.SetHelpKeyword(checkBoxActive, resources.GetString("checkBoxActive.HelpKeyword"));
			helpProvider1.SetHelpNavigator(checkBoxActive, ((HelpNavigator)(resources.GetObject("checkBoxActive.HelpNavigator"))));
			checkBoxActive.Name = "checkBoxActive";
			helpProvider1.SetShowHelp(checkBoxActive, ((bool)(resources.GetObject("checkBoxActive.ShowHelp"))));
			checkBoxActive.UseVisualStyleBackColor = true;
			// 
			// _RequiredFieldValidatorValue9
			// 
			_RequiredFieldValidatorValue9.ControlToValidate = _TextBoxValue9;
			resources.ApplyResources(_RequiredFieldValidatorValue9, "_RequiredFieldValidatorValue9");
			// 
			// _RequiredFieldValidator10
			// 
			_RequiredFieldValidator10.ControlToValidate = _TextBoxValue10;
			resources.ApplyResources(_RequiredFieldValidator10, "_RequiredFieldValidator10");
			// 
			// _RequiredFieldValidator11
			// 
			_RequiredFieldValidator11.ControlToValidate = _TextBoxValue11;
			resources.ApplyResources(_RequiredFieldValidator11, "_RequiredFieldValidator11");
			// 
			// _RequiredFieldValidator12
			// 
			_RequiredFieldValidator12.ControlToValidate = _TextBoxValue12;
			resources.ApplyResources(_RequiredFieldValidator12, "_RequiredFieldValidator12");
			// 
			// _RequiredFieldValidator13
			// 
			_RequiredFieldValidator13.ControlToValidate = _TextBoxValue13;
			resources.ApplyResources(_RequiredFieldValidator13, "_RequiredFieldValidator13");
			// 
			// _RequiredFieldValidator14
			// 
			_RequiredFieldValidator14.ControlToValidate = _TextBoxValue14;
			resources.ApplyResources(_RequiredFieldValidator14, "_RequiredFieldValidator14");
			// 
			// _RequiredFieldValidator15
			// 
			_RequiredFieldValidator15.ControlToValidate = _TextBoxValue15;
			resources.ApplyResources(_RequiredFieldValidator15, "_RequiredFieldValidator15");
			// 
			// _RequiredFieldValidator16
			// 
			_RequiredFieldValidator16.ControlToValidate = _TextBoxValue16;
			resources.ApplyResources(_RequiredFieldValidator16, "_RequiredFieldValidator16");
			// 
			// _RequiredFieldValidator18
			// 
			_RequiredFieldValidator18.ControlToValidate = _TextBoxValue18;
			resources.ApplyResources(_RequiredFieldValidator18, "_RequiredFieldValidator18");
			// 
			// _RequiredFieldValidator19
			// 
			_RequiredFieldValidator19.ControlToValidate = _TextBoxValue19;
			resources.ApplyResources(_RequiredFieldValidator19, "_RequiredFieldValidator19");
			// 
			// _RequiredFieldValidator17
			// 
			_RequiredFieldValidator17.ControlToValidate = _TextBoxValue17;
			resources.ApplyResources(_RequiredFieldValidator17, "_RequiredFieldValidator17");
			// 
			// _CustomValidatorValue9
			// 
			_CustomValidatorValue9.ControlToValidate = _TextBoxValue9;
			resources.ApplyResources(_CustomValidatorValue9, "_CustomValidatorValue9");
			_CustomValidatorValue9.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue9_Validating);
			// 
			// _CustomValidatorValue10
			// 
			_CustomValidatorValue10.ControlToValidate = _TextBoxValue10;
			resources.ApplyResources(_CustomValidatorValue10, "_CustomValidatorValue10");
			_CustomValidatorValue10.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue10_Validating);
			// 
			// _CustomValidatorValue11
			// 
			_CustomValidatorValue11.ControlToValidate = _TextBoxValue11;
			resources.ApplyResources(_CustomValidatorValue11, "_CustomValidatorValue11");
			_CustomValidatorValue11.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue11_Validating);
			// 
			// _CustomValidatorValue12
			// 
			_CustomValidatorValue12.ControlToValidate = _TextBoxValue12;
			resources.ApplyResources(_CustomValidatorValue12, "_CustomValidatorValue12");
			_CustomValidatorValue12.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue12_Validating);
			// 
			// _CustomValidatorValue13
			// 
			_CustomValidatorValue13.ControlToValidate = _TextBoxValue13;
			resources.ApplyResources(_CustomValidatorValue13, "_CustomValidatorValue13");
			_CustomValidatorValue13.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue13_Validating);
			// 
			// _CustomValidatorValue14
			// 
			_CustomValidatorValue14.ControlToValidate = _TextBoxValue14;
			resources.ApplyResources(_CustomValidatorValue14, "_CustomValidatorValue14");
			_CustomValidatorValue14.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue14_Validating);
			// 
			// _CustomValidatorValue15
			// 
			_CustomValidatorValue15.ControlToValidate = _TextBoxValue15;
			resources.ApplyResources(_CustomValidatorValue15, "_CustomValidatorValue15");
			_CustomValidatorValue15.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue15_Validating);
			// 
			// _CustomValidatorValue16
			// 
			_CustomValidatorValue16.ControlToValidate = _TextBoxValue16;
			resources.ApplyResources(_CustomValidatorValue16, "_CustomValidatorValue16");
			_CustomValidatorValue16.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue16_Validating);
			// 
			// _CustomValidatorValue17
			// 
			_CustomValidatorValue17.ControlToValidate = _TextBoxValue17;
			resources.ApplyResources(_CustomValidatorValue17, "_CustomValidatorValue17");
			_CustomValidatorValue17.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue17_Validating);
			// 
			// _CustomValidatorValue18
			// 
			_CustomValidatorValue18.ControlToValidate = _TextBoxValue18;
			resources.ApplyResources(_CustomValidatorValue18, "_CustomValidatorValue18");
			_CustomValidatorValue18.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue18_Validating);
			// 
			// _CustomValidatorValue19
			// 
			_CustomValidatorValue19.ControlToValidate = _TextBoxValue19;
			resources.ApplyResources(_CustomValidatorValue19, "_CustomValidatorValue19");
			_CustomValidatorValue19.Validating += new CustomValidator.ValidatingEventHandler(_CustomValidatorValue19_Validating);
			// 
			// _RequiredFieldValidatorFacilityCode
			// 
			_RequiredFieldValidatorFacilityCode.ControlToValidate = _TextBoxFacilityCode;
			resources.ApplyResources(_RequiredFieldValidatorFacilityCode, "_RequiredFieldValidatorFacilityCode");
			// 
			// _RequiredFieldValidatorIdOffset
			// 
			_RequiredFieldValidatorIdOffset.ControlToValidate = _TextBoxIDOffset;
			resources.ApplyResources(_RequiredFieldValidatorIdOffset, "_RequiredFieldValidatorIdOffset");
			// 
			// _RangeValidatorIdOffset
			// 
			_RangeValidatorIdOffset.ControlToValidate = _TextBoxIDOffset;
			resources.ApplyResources(_RangeValidatorIdOffset, "_RangeValidatorIdOffset");
			_RangeValidatorIdOffset.MaximumValue = "2147483647";
			_RangeValidatorIdOffset.MinimumValue = "0";
			_RangeValidatorIdOffset.Type = ValidationDataType.Integer;
			// 
			// _RangeValidatorFacilityCode
			// 
			_RangeValidatorFacilityCode.ControlToValidate = _TextBoxFacilityCode;
			resources.ApplyResources(_RangeValidatorFacilityCode, "_RangeValidatorFacilityCode");
			_RangeValidatorFacilityCode.MaximumValue = "2147483647";
			_RangeValidatorFacilityCode.MinimumValue = "0";
			_RangeValidatorFacilityCode.Type = ValidationDataType.Integer;
			// 
			// _CheckBoxFacilityCode
			// 
			resources.ApplyResources(_CheckBoxFacilityCode, "_CheckBoxFacilityCode");
			helpProvider1.SetHelpKeyword(_CheckBoxFacilityCode, resources.GetString("_CheckBoxFacilityCode.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_CheckBoxFacilityCode, ((HelpNavigator)(resources.GetObject("_CheckBoxFacilityCode.HelpNavigator"))));
			_CheckBoxFacilityCode.Name = "_CheckBoxFacilityCode";
			helpProvider1.SetShowHelp(_CheckBoxFacilityCode, ((bool)(resources.GetObject("_CheckBoxFacilityCode.ShowHelp"))));
			_CheckBoxFacilityCode.UseVisualStyleBackColor = true;
			_CheckBoxFacilityCode.CheckedChanged += new EventHandler(_CheckBoxFacilityCode_CheckedChanged);
			// 
			// _CheckBox6
			// 
			helpProvider1.SetHelpKeyword(_CheckBox6, resources.GetString("_CheckBox6.HelpKeyword"));
			helpProvider1.SetHelpNavigator(_CheckBox6, ((HelpNavigator)(resources.GetObject("_CheckBox6.HelpNavigator"))));
			resources.ApplyResources(_CheckBox6, "_CheckBox6");
			_CheckBox6.Name = "_CheckBox6";
			helpProvider1.SetShowHelp(_CheckBox6, ((bool)(resources.GetObject("_CheckBox6.ShowHelp"))));
			// 
			// CardFormatProperties
			// 
			resources.ApplyResources(this, "$this");
			helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
			helpProvider1.SetHelpNavigator(this, ((HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
			Name = "CardFormatProperties";
			helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
			_TabControlProperties.ResumeLayout(false);
			_TabPageMain.ResumeLayout(false);
			_TabPageMain.PerformLayout();
			((ISupportInitialize)(_FormValidator)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidatorName)).EndInit();
			_TabPageControlFlags.ResumeLayout(false);
			((ISupportInitialize)(_RequiredFieldValidatorValue9)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator10)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator11)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator12)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator13)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator14)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator15)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator16)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator18)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator19)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidator17)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue9)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue10)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue11)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue12)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue13)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue14)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue15)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue16)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue17)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue18)).EndInit();
			((ISupportInitialize)(_CustomValidatorValue19)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidatorFacilityCode)).EndInit();
			((ISupportInitialize)(_RequiredFieldValidatorIdOffset)).EndInit();
			((ISupportInitialize)(_RangeValidatorIdOffset)).EndInit();
			((ISupportInitialize)(_RangeValidatorFacilityCode)).EndInit();
			ResumeLayout(false);
		}
		#endregion
    }		
}
