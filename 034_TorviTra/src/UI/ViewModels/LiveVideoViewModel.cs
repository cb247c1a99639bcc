/*
 * Wraps a camera model in a VideoControlViewModel for live viewing and exposes it as a bindable
 * property. Dispose does nothing here.
 */
using System;
using TorviTra.Models;
using PluginSupport.Commands;
using PluginSupport.ViewModels;

namespace TorviTra.UI.ViewModels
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
            get => _videoControlViewModel;
            // Replacing the instance raises the notification so bound controls switch to the new
            // one.
            set
            {
                if (_videoControlViewModel != value)
                {
                    _videoControlViewModel = value;
                    OnPropertyChanged(nameof(VideoControlViewModel));
                }
            }
        }



        public void Dispose()
        {
        }
    }
}
