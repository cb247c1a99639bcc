/*
 * Progress bar contract; Initialize sets visibility, value and maximum together, and Increment
 * advances Value.
 */
namespace TelmeVan.Common.Wpf.ProgressBar
{
  public interface IProgressBar
  {
    int Maximum { get; set; }
    int Value { get; set; }
    bool IsVisible { get; set; }
    bool IsCompleted { get; set; }
    void Increment();
    void Initialize(bool visible, int value, int maximum);
  }
}
