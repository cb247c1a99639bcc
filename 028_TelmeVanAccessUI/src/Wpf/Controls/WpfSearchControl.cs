using System.Windows;
using System.Windows.Controls;

namespace TelmeVan.AccessUI.Wpf.Controls
{
    /// <summary>
    /// The search box above the point lists of the wizards and the point selection window: its
    /// text filters the list as it is typed (SearchTextChanged) and when the box is left
    /// (SearchLostFocus).
    /// </summary>
    public class WpfSearchControl : UserControl
    {
        private readonly TextBox _textBox = new TextBox();

        public WpfSearchControl()
        {
            _textBox.TextChanged += (sender, e) => SearchTextChanged?.Invoke(this, e);
            _textBox.LostFocus += (sender, e) => SearchLostFocus?.Invoke(this, e);
            Content = _textBox;
        }

        public event TextChangedEventHandler SearchTextChanged;

        public event RoutedEventHandler SearchLostFocus;

        /// <summary>
        /// The text typed into the box.
        /// </summary>
        public string ControlText
        {
            get { return _textBox.Text; }
            set { _textBox.Text = value; }
        }
    }
}
