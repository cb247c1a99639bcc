/*
 * Collects the settings for writing text to a two-row LCD: permanent or temporary display, the
 * temporary duration, a tone sequence and its duration, the row and column, and the text. Each
 * property reads its designer control when called and converts it to a short; nothing is cached.
 * InitializeControl fills the tone list and should run before ToneSequence is read. ValidateValues
 * checks the three masked boxes, and callers should check its result before reading Duration,
 * ToneDuration or ColumnPosition, which convert the box text directly.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using TelmeVan.LookupTables;
using TelmeVan.CustomValidation;

namespace TelmeVan.AccessUI.Controls
{
    public partial class ActionLcdWriteText : ActionControlBase
    {
        #region Constants
        /// <summary>
        /// Command codes that CommandType returns: 1 when the Permanent radio button is checked, 2
        /// otherwise.
        /// </summary>
        const short LCD_PERMANENT_COMMAND = 1;
        const short LCD_TEMPORARY_COMMAND = 2;
        /// <summary>
        /// Row codes that RowPosition returns: 0 (top) when the row check box is clear, 1 (bottom)
        /// when it is checked.
        /// </summary>
        const short LCD_ROW_TOP = 0;
        const short LCD_ROW_BOTTOM = 1;
        #endregion								

        #region Properties
        public short CommandType
        {
            get
            {
                short iResponse = -1; 

                if (_RadioButtonPermanent.Checked)
                {
                    iResponse = LCD_PERMANENT_COMMAND;
                }
                else
                {
                    iResponse = LCD_TEMPORARY_COMMAND;
                }

                return iResponse;
            }
        }

        public short Duration
        {
            get 
            {
                // The range validator limits this box to 1 through 31, so "12" gives 12 once
                // ValidateValues has passed.
                return Convert.ToInt16(_MaskedTextBoxTempTime.Text);
            }
        }

        public short ToneSequence
        {
            get 
            {
                // SelectedValue comes from the binding set up in InitializeControl. With no
                // selection it is null, which Convert.ToInt16 turns into 0.
                return Convert.ToInt16(_ComboBoxTone.SelectedValue);
            }
        }

        public short ToneDuration
        {
            get 
            {
                // Limited to 0 through 31 by its range validator, so a zero tone time passes
                // validation.
                return Convert.ToInt16(_MaskedTextBoxToneTime.Text);
            }
        }

        public short RowPosition
        {
            get 
            {
                short iResponse = -1; 

                if (_CheckBoxRow.Checked)
                {
                    iResponse = LCD_ROW_BOTTOM;
                }
                else
                {
                    iResponse = LCD_ROW_TOP;
                }

                return iResponse;
            }
        }
        public short ColumnPosition
        {
            get 
            {
                // Limited to 0 through 15 by its range validator. For example, "7" gives column 7.
                return Convert.ToInt16(_MaskedTextBoxColumnPosition.Text);
            }
        }

        public string DisplayText
        {
            get 
            { 
                return _TextBoxOutputText.Text; 
            }
        }
        #endregion

        #region Public Methods

        public ActionLcdWriteText()
        {
            InitializeComponent();
        }

        public override void InitializeControl()
        {
            // Binds the tone combo to the ToneSequence lookup table, which supplies the
            // SelectedValue and the item descriptions used for the tooltip.
            LookupTable.SetLookupTableToCombobox(_ComboBoxTone, LookupTable.ToneSequence);
        }

        public override bool ValidateValues()
        {
            bool valid = true;

             // All six validators run before any result is read, so each one updates its own state
             // even when an earlier one fails.
             _RequiredFieldValidatorDuration.Validate();
            _RequiredFieldValidatorTextColumn.Validate();
            _RequiredFieldValidatorToneTime.Validate();
            _RangeValidatorDuration.Validate();
            _RangeValidatorTextColumn.Validate();
            _RangeValidatorToneTime.Validate();
            
            // The &= chain keeps valid false once any validator fails. An empty duration box alone
            // makes the method return false.
            valid &= _RequiredFieldValidatorDuration.IsValid;
            valid &= _RequiredFieldValidatorTextColumn.IsValid;
            valid &= _RequiredFieldValidatorToneTime.IsValid;
            valid &= _RangeValidatorDuration.IsValid;
            valid &= _RangeValidatorTextColumn.IsValid;
            valid &= _RangeValidatorToneTime.IsValid;
                        
            return valid;
        }
        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Event Handlers
        
        private void _ComboBoxTone_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Index -1 means nothing is selected, so no item is cast and the previous tooltip
                // stays.
                if (_ComboBoxTone.SelectedIndex != -1)
                {
                    _ToolTip.SetToolTip(_ComboBoxTone, 
                    ((IDNameDescriptionLookupTable)_ComboBoxTone.SelectedItem).Description);
                }
            }
            catch (Exception exp)
            {
                // Exceptions from the cast or the tooltip call go to the application's handler
                // instead of escaping the event.
                AppContext.One.ExHandler.Handle(exp);
            }
        }
        #endregion

} // End of ActionLcdWriteText class.
} // End of TelmeVan.AccessUI.Controls namespace.
