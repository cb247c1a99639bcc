using System;
using System.Drawing;
using System.Windows.Forms;

namespace TelmeVan.Common
{
  /// <summary>
  /// A search box that shows DefaultText (in ForeColor and FontStyle) while nothing is typed;
  /// CtrlTextChanged is raised for each typed change and CtrlLeave when the box loses the focus.
  /// </summary>
  public class ucFilterSearch : UserControl
  {
    private readonly TextBox _textBox = new TextBox();
    private bool _showingDefault;

    public ucFilterSearch()
    {
      _textBox.Dock = DockStyle.Fill;
      _textBox.GotFocus += (s, e) => { if (_showingDefault) ShowText(string.Empty); };
      _textBox.Leave += (s, e) =>
      {
        if (_textBox.Text.Length == 0) ShowDefault();
        CtrlLeave?.Invoke(this, e);
      };
      _textBox.TextChanged += (s, e) => { if (!_showingDefault) CtrlTextChanged?.Invoke(this, e); };
      Controls.Add(_textBox);
      Height = _textBox.Height;
    }

    public event EventHandler CtrlTextChanged;
    public event EventHandler CtrlLeave;

    /// <summary>The text shown while nothing is typed.</summary>
    public string DefaultText { get; set; } = string.Empty;

    /// <summary>The style of the default text.</summary>
    public FontStyle FontStyle { get; set; } = FontStyle.Regular;

    /// <summary>What the user typed; empty while the default text shows.</summary>
    public string ControlText => _showingDefault ? string.Empty : _textBox.Text;

    /// <summary>Shows the default text in the control's colours.</summary>
    public void InitControl()
    {
      _textBox.BackColor = BackColor;
      ShowDefault();
    }

    private void ShowDefault()
    {
      _showingDefault = true;
      _textBox.ForeColor = ForeColor;
      _textBox.Font = new Font(Font, FontStyle);
      _textBox.Text = DefaultText;
    }

    private void ShowText(string text)
    {
      _showingDefault = false;
      _textBox.ForeColor = SystemColors.WindowText;
      _textBox.Font = new Font(Font, FontStyle.Regular);
      _textBox.Text = text;
    }
  }
}
