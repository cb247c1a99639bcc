namespace TelmeVan.AccessUI.Controls
{
  using System;
  using System.ComponentModel;
  using System.Windows.Forms;
  using TelmeVan.Extensions;

  public class ActionControlPoint : ActionLookupControl
  {
    IContainer components = null;

    #region Component Designer generated code
    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    void InitializeComponent ()
    {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(ActionControlPoint));
      this._LabelRepeat = new System.Windows.Forms.Label();
      this._LabelOffTime = new System.Windows.Forms.Label();
      this._LabelOnTime = new System.Windows.Forms.Label();
      this._RequiredFieldValidatorRepeat = new TelmeVan.CustomValidation.RequiredFieldValidator();
      this._MaskedTextBoxRepeat = new System.Windows.Forms.MaskedTextBox();
      this._RequiredFieldValidatorOffTime = new TelmeVan.CustomValidation.RequiredFieldValidator();
      this._MaskedTextBoxOffTime = new System.Windows.Forms.MaskedTextBox();
      this._RequiredFieldValidatorOnTime = new TelmeVan.CustomValidation.RequiredFieldValidator();
      this._MaskedTextBoxOnTime = new System.Windows.Forms.MaskedTextBox();
      this._RangeValidatorOnTime = new TelmeVan.CustomValidation.RangeValidator();
      this._RangeValidatorOffTime = new TelmeVan.CustomValidation.RangeValidator();
      this._RangeValidatorRepeat = new TelmeVan.CustomValidation.RangeValidator();
      this._GroupBoxCommand.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorRepeat)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOffTime)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOnTime)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOnTime)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOffTime)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorRepeat)).BeginInit();
      this.SuspendLayout();
      // 
      // _ComboBoxLookup
      // 
      resources.ApplyResources(this._ComboBoxLookup, "_ComboBoxLookup");
      this._ToolTip.SetToolTip(this._ComboBoxLookup, resources.GetString("_ComboBoxLookup.ToolTip"));
      // 
      // _GroupBoxCommand
      // 
      resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
      this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxRepeat);
      this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxOffTime);
      this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxOnTime);
      this._GroupBoxCommand.Controls.Add(this._LabelRepeat);
      this._GroupBoxCommand.Controls.Add(this._LabelOffTime);
      this._GroupBoxCommand.Controls.Add(this._LabelOnTime);
      this._ToolTip.SetToolTip(this._GroupBoxCommand, resources.GetString("_GroupBoxCommand.ToolTip"));
      this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
      this._GroupBoxCommand.Controls.SetChildIndex(this._ComboBoxLookup, 0);
      this._GroupBoxCommand.Controls.SetChildIndex(this._LabelOnTime, 0);
      this._GroupBoxCommand.Controls.SetChildIndex(this._LabelOffTime, 0);
      this._GroupBoxCommand.Controls.SetChildIndex(this._LabelRepeat, 0);
      this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxOnTime, 0);
      this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxOffTime, 0);
      this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxRepeat, 0);
      // 
      // _ButtonExecute
      // 
      resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
      this._ToolTip.SetToolTip(this._ButtonExecute, resources.GetString("_ButtonExecute.ToolTip"));
      // 
      // _LabelRepeat
      // 
      resources.ApplyResources(this._LabelRepeat, "_LabelRepeat");
      this._LabelRepeat.Name = "_LabelRepeat";
      this._ToolTip.SetToolTip(this._LabelRepeat, resources.GetString("_LabelRepeat.ToolTip"));
      // 
      // _LabelOffTime
      // 
      resources.ApplyResources(this._LabelOffTime, "_LabelOffTime");
      this._LabelOffTime.Name = "_LabelOffTime";
      this._ToolTip.SetToolTip(this._LabelOffTime, resources.GetString("_LabelOffTime.ToolTip"));
      // 
      // _LabelOnTime
      // 
      resources.ApplyResources(this._LabelOnTime, "_LabelOnTime");
      this._LabelOnTime.Name = "_LabelOnTime";
      this._ToolTip.SetToolTip(this._LabelOnTime, resources.GetString("_LabelOnTime.ToolTip"));
      // 
      // _RequiredFieldValidatorRepeat
      // 
      this._RequiredFieldValidatorRepeat.ControlToValidate = this._MaskedTextBoxRepeat;
      resources.ApplyResources(this._RequiredFieldValidatorRepeat, "_RequiredFieldValidatorRepeat");
      // 
      // _MaskedTextBoxRepeat
      // 
      resources.ApplyResources(this._MaskedTextBoxRepeat, "_MaskedTextBoxRepeat");
      this._MaskedTextBoxRepeat.AllowPromptAsInput = false;
      this._MaskedTextBoxRepeat.AsciiOnly = true;
      this._MaskedTextBoxRepeat.BeepOnError = true;
      this._MaskedTextBoxRepeat.HidePromptOnLeave = true;
      this._MaskedTextBoxRepeat.Name = "_MaskedTextBoxRepeat";
      this._ToolTip.SetToolTip(this._MaskedTextBoxRepeat, resources.GetString("_MaskedTextBoxRepeat.ToolTip"));
      // 
      // _RequiredFieldValidatorOffTime
      // 
      this._RequiredFieldValidatorOffTime.ControlToValidate = this._MaskedTextBoxOffTime;
      resources.ApplyResources(this._RequiredFieldValidatorOffTime, "_RequiredFieldValidatorOffTime");
      // 
      // _MaskedTextBoxOffTime
      // 
      resources.ApplyResources(this._MaskedTextBoxOffTime, "_MaskedTextBoxOffTime");
      this._MaskedTextBoxOffTime.AllowPromptAsInput = false;
      this._MaskedTextBoxOffTime.AsciiOnly = true;
      this._MaskedTextBoxOffTime.BeepOnError = true;
      this._MaskedTextBoxOffTime.HidePromptOnLeave = true;
      this._MaskedTextBoxOffTime.Name = "_MaskedTextBoxOffTime";
      this._ToolTip.SetToolTip(this._MaskedTextBoxOffTime, resources.GetString("_MaskedTextBoxOffTime.ToolTip"));
      // 
      // _RequiredFieldValidatorOnTime
      // 
      this._RequiredFieldValidatorOnTime.ControlToValidate = this._MaskedTextBoxOnTime;
      resources.ApplyResources(this._RequiredFieldValidatorOnTime, "_RequiredFieldValidatorOnTime");
      // 
      // _MaskedTextBoxOnTime
      // 
      resources.ApplyResources(this._MaskedTextBoxOnTime, "_MaskedTextBoxOnTime");
      this._MaskedTextBoxOnTime.AllowPromptAsInput = false;
      this._MaskedTextBoxOnTime.AsciiOnly = true;
      this._MaskedTextBoxOnTime.BeepOnError = true;
      this._MaskedTextBoxOnTime.HidePromptOnLeave = true;
      this._MaskedTextBoxOnTime.Name = "_MaskedTextBoxOnTime";
      this._ToolTip.SetToolTip(this._MaskedTextBoxOnTime, resources.GetString("_MaskedTextBoxOnTime.ToolTip"));
      // 
      // _RangeValidatorOnTime
      // 
      this._RangeValidatorOnTime.ControlToValidate = this._MaskedTextBoxOnTime;
      resources.ApplyResources(this._RangeValidatorOnTime, "_RangeValidatorOnTime");
      this._RangeValidatorOnTime.MaximumValue = "255";
      this._RangeValidatorOnTime.MinimumValue = "0";
      this._RangeValidatorOnTime.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
      // 
      // _RangeValidatorOffTime
      // 
      this._RangeValidatorOffTime.ControlToValidate = this._MaskedTextBoxOffTime;
      resources.ApplyResources(this._RangeValidatorOffTime, "_RangeValidatorOffTime");
      this._RangeValidatorOffTime.MaximumValue = "255";
      this._RangeValidatorOffTime.MinimumValue = "0";
      this._RangeValidatorOffTime.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
      // 
      // _RangeValidatorRepeat
      // 
      this._RangeValidatorRepeat.ControlToValidate = this._MaskedTextBoxRepeat;
      resources.ApplyResources(this._RangeValidatorRepeat, "_RangeValidatorRepeat");
      this._RangeValidatorRepeat.MaximumValue = "255";
      this._RangeValidatorRepeat.MinimumValue = "0";
      this._RangeValidatorRepeat.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
      // 
      // ActionControlPoint
      // 
      resources.ApplyResources(this, "$this");
      this.Name = "ActionControlPoint";
      this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
      this._GroupBoxCommand.ResumeLayout(false);
      this._GroupBoxCommand.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorRepeat)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOffTime)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOnTime)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOnTime)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOffTime)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorRepeat)).EndInit();
      this.ResumeLayout(false);
    }
    #endregion

    #region Members
    private const string MAX_ON_TIME_SINGLE_PULSE = "32767";
    private const string MAX_ON_TIME_REPEAT_PULSE = "255";
    private const string MAX_OFF_TIME_REPEAT_PULSE = "255";
    private const string MASK_THREE_DIGIT = "000";
    private const string MASK_FIVE_DIGIT = "00000";
    private const string DEFAULT_VALUE = "0";
    private Label _LabelRepeat;
    private Label _LabelOffTime;
    private Label _LabelOnTime;
    private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorRepeat;
    private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorOffTime;
    private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorOnTime;
    private TelmeVan.CustomValidation.RangeValidator _RangeValidatorOnTime;
    private TelmeVan.CustomValidation.RangeValidator _RangeValidatorOffTime;
    private TelmeVan.CustomValidation.RangeValidator _RangeValidatorRepeat;
    private MaskedTextBox _MaskedTextBoxOnTime;
    private MaskedTextBox _MaskedTextBoxOffTime;
    private MaskedTextBox _MaskedTextBoxRepeat;

    public const short COMMAND_UNKNOWN = 0;
    public const short COMMAND_ON = 2;
    public const short COMMAND_OFF = 1;
    public const short COMMAND_SINGLE_PULSE = 3;
    public const short COMMAND_REPEAT_PULSE = 4;
    #endregion

    #region Constructors
    /// <summary>
    /// Constructor
    /// </summary>
    public ActionControlPoint ()
    {
      // This call is required by the Windows.Forms Designer.
      InitializeComponent ();
    }
    #endregion

    #region Properties
    public short Command
    {
      get
      {
        return Convert.ToInt16 (_ComboBoxLookup.SelectedValue);
      }
      set
      {
        _ComboBoxLookup.SelectedValue = value;
        if (_ComboBoxLookup.SelectedValue == null)
        {
          if (_ComboBoxLookup.Items.Count > 0)
          {
            _ComboBoxLookup.SelectedIndex = 0;
          }
          else
          {
            _ComboBoxLookup.SelectedIndex = -1;
          }
        }
      }
    }

    public short OnTime
    {
      get
      {
        return Convert.ToInt16 (_MaskedTextBoxOnTime.Text);
      }
      set
      {
        _MaskedTextBoxOnTime.Text = value.ToString();
      }
    }

    public short OffTime
    {
      get
      {
        return Convert.ToInt16 (_MaskedTextBoxOffTime.Text);
      }
      set
      {
        _MaskedTextBoxOffTime.Text = value.ToString();
      }
    }

    public short Repeat
    {
      get
      {
        return Convert.ToInt16 (_MaskedTextBoxRepeat.Text);
      }
      set
      {
        _MaskedTextBoxRepeat.Text = value.ToString();
      }
    }
    #endregion

    #region Methods
    [Localizable (false)]
    public override bool ValidateValues ()
    {
      bool valuesValid = true;

      try
      {
        _RequiredFieldValidatorOnTime.Validate ();
        _RequiredFieldValidatorOffTime.Validate ();
        _RequiredFieldValidatorRepeat.Validate ();
        _RangeValidatorOnTime.Validate ();
        _RangeValidatorOffTime.Validate ();
        _RangeValidatorRepeat.Validate ();
        valuesValid &= _RequiredFieldValidatorOnTime.IsValid;
        valuesValid &= _RequiredFieldValidatorOffTime.IsValid;
        valuesValid &= _RequiredFieldValidatorRepeat.IsValid;
        valuesValid &= _RangeValidatorOnTime.IsValid;
        valuesValid &= _RangeValidatorOffTime.IsValid;
        valuesValid &= _RangeValidatorRepeat.IsValid;

      }
      catch (Exception E)
      {
        E.WriteToTrace ();
      }

      return valuesValid;
    }

    [Localizable (false)]
    protected override void HandleSelectedIndexChanged ()
    {
      try
      {
        int commandValue = Convert.ToInt16 (_ComboBoxLookup.SelectedValue);
        switch (commandValue) 
        {
          case COMMAND_SINGLE_PULSE:
            _LabelOnTime.Visible = true;
            _MaskedTextBoxOnTime.Visible = true;

            _LabelOffTime.Visible = false;
            _MaskedTextBoxOffTime.Text = DEFAULT_VALUE;
            _MaskedTextBoxOffTime.Visible = false;

            _LabelRepeat.Visible = false;
            _MaskedTextBoxRepeat.Text = DEFAULT_VALUE;
            _MaskedTextBoxRepeat.Visible = false;

            _RangeValidatorOnTime.MaximumValue = MAX_ON_TIME_SINGLE_PULSE;

            _MaskedTextBoxOnTime.Mask = MASK_FIVE_DIGIT;
            _ToolTip.SetToolTip (_MaskedTextBoxOnTime, ResConstants.ValidateControlPointOnTimeSingle);
            break;

          case COMMAND_REPEAT_PULSE:
            _LabelOnTime.Visible = true;
            _MaskedTextBoxOnTime.Visible = true;

            _LabelOffTime.Visible = true;
            _MaskedTextBoxOffTime.Visible = true;

            _LabelRepeat.Visible = true;
            _MaskedTextBoxRepeat.Visible = true;
            
            _RangeValidatorOnTime.MaximumValue = MAX_ON_TIME_REPEAT_PULSE;
            _RangeValidatorOffTime.MaximumValue = MAX_OFF_TIME_REPEAT_PULSE;

            _MaskedTextBoxOnTime.Mask = MASK_THREE_DIGIT;
            _ToolTip.SetToolTip (_MaskedTextBoxOnTime, ResConstants.ValidateControlPointOnTimeRepeat);
            break;

          case COMMAND_OFF:
            // Fall through
          default:
            _LabelOnTime.Visible = false;
            _MaskedTextBoxOnTime.Text = DEFAULT_VALUE;
            _MaskedTextBoxOnTime.Visible = false;

            _LabelOffTime.Visible = false;
            _MaskedTextBoxOffTime.Text = DEFAULT_VALUE;
            _MaskedTextBoxOffTime.Visible = false;

            _LabelRepeat.Visible = false;
            _MaskedTextBoxRepeat.Text = DEFAULT_VALUE;
            _MaskedTextBoxRepeat.Visible = false;
            break;
        }
      }
      catch (Exception E)
      {
        E.WriteToTrace ();
      }
    }

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose (bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose ();
      }
      base.Dispose (disposing);
    }
    #endregion
  }
}
