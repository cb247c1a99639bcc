/*
 * Wraps a camera description parsed from XML and exposes its name, ids, PTZ flag, record timing
 * and event id for binding, writing edits back into the same CameraModel. The constructor builds
 * the model only when CameraModel.Validate accepts the XML root, then creates a
 * VideoControlViewModel over it and relays that object's IsPtzEnabled changes. GetDeviceConfig
 * serialises the edited model back to XML and reports the model's IsChanged flag with it.
 */
using System;
using System.ComponentModel;
using System.Xml.Linq;
using TorviTra.Models;
using PluginSupport.ViewModels;

namespace TorviTra.UI.ViewModels
{
    public class CameraConfigViewModel : NotifyPropertyChangedBase, IDisposable
    {
        #region Instance Fields

        private readonly CameraModel _cameraModel;
        private VideoControlViewModel _videoControlViewModel;
        #endregion Instance Fields

        #region Constructors

        public CameraConfigViewModel(XDocument cameraXml, bool isInTrialMode)
        {
            if (cameraXml is null)
            {
                // With no XML the constructor leaves both the model and the video control view
                // model null.
                return;
            }
            string errorMessage;
            if (CameraModel.Validate(cameraXml.Root, out errorMessage))
            {
                // If validation fails the model stays null, yet the video control view model below
                // is still created with it.
                _cameraModel = CameraModel.Parse(cameraXml);
                _cameraModel.IsInTrialMode = isInTrialMode;
            }
            _videoControlViewModel = new VideoControlViewModel(_cameraModel);
            _videoControlViewModel.PropertyChanged += VideoControlViewModelPropertyChanged;
        }

        #endregion Constructors

        #region Public Properties

        public string CameraName { get { return _cameraModel.Name; } }

        public string CameraUniqueId { get { return _cameraModel.DeviceId; } }

        /// <summary>
        /// A null physical id is shown as the literal text Not Set.
        /// </summary>
        public string CameraPhysicalId { get { return _cameraModel.PhysicalId ?? "Not Set"; } }

        public bool IsPtzEnabled { get { return _cameraModel.IsPtzEnabled; } }

        /// <summary>
        /// Exposed as decimal over an int: the setter truncates toward zero, so 2.7 is stored as 2,
        /// and it compares as decimal first, so setting 2.0 over a stored 2 raises no notification.
        /// </summary>
        public decimal PreRecordTime
        {
            get
            {
                return (decimal)_cameraModel.PreRecordTime.Value;
            }
            set
            {
                if ((decimal)_cameraModel.PreRecordTime.Value != value)
                {
                    _cameraModel.PreRecordTime.Value = (int)value;
                    OnPropertyChanged("PreRecordTime");
                }
            }
        }

        /// <summary>
        /// Follows the same conversion rules as PreRecordTime.
        /// </summary>
        public decimal PostRecordTime
        {
            get
            {
                return (decimal)_cameraModel.PostRecordTime.Value;
            }
            set
            {
                if ((decimal)_cameraModel.PostRecordTime.Value != value)
                {
                    _cameraModel.PostRecordTime.Value = (int)value;
                    OnPropertyChanged("PostRecordTime");
                }
            }
        }

        public VideoControlViewModel VideoControlViewModel
        {
            get { return _videoControlViewModel; }
            set
            {
                if (!ReferenceEquals(_videoControlViewModel, value))
                {
                    _videoControlViewModel = value;
                    OnPropertyChanged("VideoControlViewModel");
                }
            }
        }

        public long RecordEventId
        {
            get
            {
                return _cameraModel.RecordEventId;
            }
            set
            {
                // The value is narrowed to int and no change notification is raised.
                if (_cameraModel.RecordEventId != value)
                {
                    _cameraModel.RecordEventId = (int)value;
                }
            }
        }

        #endregion Public Properties

        #region Public Methods and Operators

        public XDocument GetDeviceConfig(out bool refreshNeed)
        {
            refreshNeed = _cameraModel.IsChanged;
            return _cameraModel.ToXmlDocument();
        }

        public bool Validate(out string errorMessage)
        {
            // Reports success with an empty message without inspecting the model.
            errorMessage = string.Empty;

            return true;
        }

        #endregion Public Methods and Operators

        #region IDisposable

        public void Dispose()
        {
        }

        #endregion IDisposable

        #region Methods

        /// <summary>
        /// Re-raises only IsPtzEnabled, so bindings on this object re-read it from the camera
        /// model.
        /// </summary>
        private void VideoControlViewModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(IsPtzEnabled))
            {
                OnPropertyChanged("IsPtzEnabled");
            }
        }

        #endregion Methods
    }
}
