/*
 * Wraps one camera's XML configuration for a settings view. The constructor validates the XML root
 * and parses it into a CameraModel. The camera's name, id, PTZ flag and pre- and post-record times
 * are exposed for binding, and GetDeviceConfig writes the model back to XML. A
 * VideoControlViewModel built on the same model is owned here: its PTZ-enabled notification is
 * relayed under this class's property name, and Dispose disposes it.
 */
using System;
using System.Xml.Linq;

using MilestonePlugin.Models;

using PluginSupport.ViewModels;

namespace MilestonePlugin.UI.ViewModels
{
    public class CameraConfigViewModel : NotifyPropertyChangedBase, IDisposable
    {
        /// <summary>
        /// The one model shared with the video control view model built on it; every property here
        /// reads or writes it directly.
        /// </summary>
        CameraModel _cameraModel;

        VideoControlViewModel _videoControlViewModel;

        public CameraConfigViewModel(XDocument cameraXml, bool isInTrialMode)
        {
            if (cameraXml != null)
            {
                string errormessage;
                // Only a root that passes CameraModel.Validate is parsed; one that fails throws with
                // the validation's message, as no camera model can be made from it.
                if (CameraModel.Validate(cameraXml.Root, out errormessage))
                {
                    _cameraModel = CameraModel.Parse(cameraXml);
                    _cameraModel.IsInTrialMode = isInTrialMode;
                }
                else
                {
                    throw new ArgumentException(errormessage, "cameraXml");
                }
                // Built only after parsing succeeds and trial mode is set, so the video control
                // view model sees the same fully prepared CameraModel instance.
                _videoControlViewModel = new VideoControlViewModel(_cameraModel);
                _videoControlViewModel.PropertyChanged += VideoControlViewModelPropertyChanged;
            }
        }

        public string CameraName
        {
            get
            {
                return _cameraModel.Name;
            }
        }

        public string CameraUniqueId
        {
            get
            {
                return _cameraModel.DeviceId;
            }
        }

        public bool IsPTZEnabled
        {
            get
            {
                return _cameraModel.IsPtzEnabled;
            }
        }

        public decimal PreRecordTime
        {
            get
            {
                return _cameraModel.PreRecordTime.Value;
            }
            set
            {
                // The bound decimal is compared with the stored int and then cast, which drops any
                // fraction toward zero: 2.7 is stored as 2, and the getter then returns 2.
                if (_cameraModel.PreRecordTime.Value != value)
                {
                    _cameraModel.PreRecordTime.Value = (int)value;
                    OnPropertyChanged("PreRecordTime");
                }
            }
        }

        public decimal PostRecordTime
        {
            get
            {
                return _cameraModel.PostRecordTime.Value;
            }
            set
            {
                if (_cameraModel.PostRecordTime.Value != value)
                {
                    // As with PreRecordTime, the fraction is dropped before the value is stored.
                    _cameraModel.PostRecordTime.Value = (int)value;
                    OnPropertyChanged("PostRecordTime");
                }
            }
        }

        public VideoControlViewModel VideoControlViewModel
        {
            get
            {
                return _videoControlViewModel;
            }
            set
            {
                if (_videoControlViewModel != value)
                {
                    _videoControlViewModel = value;
                    OnPropertyChanged("VideoControlViewModel");
                }
            }
        }

        public XDocument GetDeviceConfig(out bool refreshNeed)
        {
            // refreshNeed carries the model's IsChanged flag; the returned document is the model
            // serialized back to XML.
            refreshNeed = _cameraModel.IsChanged;
            return _cameraModel.ToXmlDocument();
        }

        public bool Validate(out string errormessage)
        {
            bool validated = true;
            errormessage = string.Empty;
            return validated;
        }

        public void Dispose()
        {
            _videoControlViewModel.Dispose();
        }

        void VideoControlViewModelPropertyChanged(Object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Only a notification named exactly "IsPtzEnabled" is relayed.
            if (e.PropertyName == "IsPtzEnabled")
            {
                // The relayed name uses this class's own spelling, since bindings match property
                // names exactly.
                OnPropertyChanged("IsPTZEnabled");
            }
        }
    }
}
