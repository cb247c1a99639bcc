using System;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;
using TelmeVan.Common.Wpf.ProgressBar;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels
{
    /// <summary>
    /// The second view of the download window: the progress of the download (the model counts
    /// it through IProgressBar) and its log as a page, renewed whenever the log changes.
    /// </summary>
    public class DownloadLogViewModel : ViewModelBase, IProgressBar
    {
        private int _maximum;
        private int _value;
        private bool _isVisible;
        private bool _isCompleted;

        public DownloadLogViewModel(ScpSelectMainModel model)
            : base(model)
        {
            Title = Properties.Resources.Download;
            model.Log.LogUpdated += (sender, e) => OnPropertyChanged("LogHtml");
        }

        /// <summary>
        /// The download log as a page.
        /// </summary>
        public string LogHtml
        {
            get { return Model.Log.ToString(); }
        }

        /// <summary>
        /// The log shows every item (detail) rather than the summary.
        /// </summary>
        public bool IsDetailView
        {
            get { return Model.Log.LogLevel == DownloadLogLevel.detail; }
            set { Model.Log.LogLevel = value ? DownloadLogLevel.detail : DownloadLogLevel.summary; }
        }

        public int Maximum
        {
            get { return _maximum; }
            set { _maximum = value; OnPropertyChanged("Maximum"); }
        }

        public int Value
        {
            get { return _value; }
            set { _value = value; OnPropertyChanged("Value"); }
        }

        public bool IsVisible
        {
            get { return _isVisible; }
            set { _isVisible = value; OnPropertyChanged("IsVisible"); }
        }

        public bool IsCompleted
        {
            get { return _isCompleted; }
            set { _isCompleted = value; OnPropertyChanged("IsCompleted"); }
        }

        public void Increment()
        {
            Value = Math.Min(Value + 1, Maximum);
        }

        public void Initialize(bool visible, int value, int maximum)
        {
            Maximum = maximum;
            Value = value;
            IsVisible = visible;
            IsCompleted = false;
        }
    }
}
