/*
 * Holds the view model behind a live video view: it builds a VideoControlViewModel for the given
 * camera model and disposes it when disposed.
 */
using System;
using System.Windows;

using MilestonePlugin.Models;

using PluginSupport.ViewModels;

namespace MilestonePlugin.UI.ViewModels
{
    public class LiveVideoViewModel : NotifyPropertyChangedBase, IDisposable
    {
        private VideoControlViewModel _videoControlViewModel;

        public LiveVideoViewModel(CameraModel cameraModel)
        {
            _videoControlViewModel = new VideoControlViewModel(cameraModel);
        }

        public VideoControlViewModel VideoControlViewModel
        {
            get
            {
                return _videoControlViewModel;
            }
            set
            {
                // Replacing it does not dispose the previous instance; Dispose reaches only the
                // one held at that time.
                if (_videoControlViewModel != value)
                {
                    _videoControlViewModel = value;
                    OnPropertyChanged("VideoControlViewModel");
                }
            }
        }

        public void Dispose()
        {
            _videoControlViewModel.Dispose();
        }
    }
}
