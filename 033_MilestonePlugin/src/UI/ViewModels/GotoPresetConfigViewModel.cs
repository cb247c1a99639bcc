/*
 * Backs the configuration view of a go-to-preset action. The constructor parses the device XML for
 * its preset list and selects the first preset, or the stored one when an action is given. In
 * parallel, a BackgroundWorker parses the XML again and opens a PTZ connection to learn whether
 * the camera supports PTZ. Until that worker finishes, IsConnectionProgress is true and both PTZ
 * flags read false. Its completion handler then raises the notifications for the fields it wrote.
 * ToXml turns the chosen PresetId back into action XML.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

using MilestonePlugin.Actions;
using MilestonePlugin.Models;

using PluginSupport.ViewModels;

using VideoOS.Platform;

namespace MilestonePlugin.UI.ViewModels
{
    public class GotoPresetConfigViewModel : NotifyPropertyChangedBase
    {
        // Properties from the action configuration from server
        int _presetId;
        /// <summary>
        /// True from construction until the PTZ probe finishes; it gates both IsPtzCamera and
        /// IsNotPtzCamera so the view shows neither state meanwhile.
        /// </summary>
        bool _isConnectionProgress;

        // State variables for resolving PTZ support
        XDocument _xmlDeviceConfig;
        System.ComponentModel.BackgroundWorker isPtzCameraBackgroundWorker;
        bool _isPtzCamera;

        // Properties for preset selection
        List<Preset> _presets;
        Preset _selectedPreset;
        int _index;
        bool _presetsExist;
        /// <summary>
        /// Starts true, so a camera with no parsed model or no preset list shows the empty state
        /// without further setup.
        /// </summary>
        bool _presetsDoNotExist = true;

        public List<Preset> Presets
        {
            get
            {
                return _presets;
            }
            set
            {
                if (_presets != value)
                {
                    _presets = value;
                    OnPropertyChanged("Presets");
                }
            }
        }

        public Preset SelectedPreset
        {
            get
            {
                return _selectedPreset;
            }
            set
            {
                if (_selectedPreset == value)
                    return;

                // A null value is ignored and the previous preset stays selected; Index is copied
                // from the preset without raising an Index notification.
                if (value == null)
                    return;

                // Use the already validated value
                _selectedPreset = value;
                _index = _selectedPreset.Index;
                OnPropertyChanged("SelectedPreset");
            }
        }

        public int PresetId
        {
            get
            {
                return _presetId;
            }
            set
            {
                // Check for changes
                if (_presetId != value)
                {
                    _presetId = value;
                    OnPropertyChanged("PresetId");
                }
            }
        }

        public int Index
        {
            get
            {
                return _index;
            }
            set
            {
                // Check for changes
                if (_index != value)
                {
                    _index = value;
                    OnPropertyChanged("Index");
                }
            }
        }

        public GotoPresetConfigViewModel(GotoPresetAction action, XDocument XmlDeviceConfig)
        {
            // Set before the worker starts, so the view shows the progress state from the first
            // read.
            IsConnectionProgress = true;
            _xmlDeviceConfig = XmlDeviceConfig;
            // Parsed here only for the preset list; ResolveIsPtzCamera parses its own copy on the
            // worker thread, so the two threads never share a model.
            CameraModel cameraModel = CameraModel.Parse(_xmlDeviceConfig);
            isPtzCameraBackgroundWorker = new System.ComponentModel.BackgroundWorker();
            isPtzCameraBackgroundWorker.DoWork += IsPtzCameraBackgroundWorkerDoWork;
            isPtzCameraBackgroundWorker.RunWorkerCompleted += IsPtzCameraBackgroundWorkerRunWorkerCompleted;
            // Started before the preset list is filled; DoWork writes only _isPtzCamera and
            // _isConnectionProgress, so it does not touch the preset fields set below.
            isPtzCameraBackgroundWorker.RunWorkerAsync();

            // Setup the preset list
            if (cameraModel != null && cameraModel.Presets != null)
            {
                _presets = cameraModel.Presets;
                _presetsDoNotExist = true;
                _presetsExist = false;

                //is there at least one to use for initial value to avoid single return
                if (_presets.Count > 0)
                {
                    _presetsDoNotExist = false;
                    _presetsExist = true;
                    SelectedPreset = Presets[0];
                }
            }

            if (action != null)
            {
                // The stored preset, found by its position, is selected in place of the first one.
                PresetId = action.PresetId;
                // _presets is null when no preset list was parsed, hence the null-conditional
                // lookup; with no match, the first preset stays selected. Example: a PresetId of 3
                // selects the preset whose Index is 3.
                var storedPreset = _presets?.Find(p => p.Index == action.PresetId);
                if (storedPreset != null)
                    SelectedPreset = storedPreset;
            }
        }

        public XDocument ToXml
        {
            get
            {
                // Built from PresetId alone; choosing a SelectedPreset changes Index but not
                // PresetId.
                return GotoPresetAction.GeneratePresetActionXml(PresetId);
            }
        }

        #region properties used for presentation in the gui only

        public bool IsConnectionProgress
        {
            get
            {
                return _isConnectionProgress;
            }
            set
            {
                if (_isConnectionProgress != value)
                {
                    _isConnectionProgress = value;
                    OnPropertyChanged("IsConnectionProgress");
                }
            }
        }

        public bool IsPtzCamera
        {
            get
            {
                return (!_isConnectionProgress && _isPtzCamera);
            }
            set
            {
                if (_isPtzCamera != value)
                {
                    _isPtzCamera = value;
                    OnPropertyChanged("IsPtzCamera");
                    OnPropertyChanged("IsNotPtzCamera");
                }
            }
        }

        public bool PresetsExist
        {
            get
            {
                return _presetsExist;
            }
            set
            {
                if (_presetsExist == value)
                    return;

                _presetsExist = value;
                OnPropertyChanged("PresetsExist");
            }
        }

        public bool PresetsDoNotExist
        {
            get
            {
                return _presetsDoNotExist;
            }
            set
            {
                if (_presetsDoNotExist == value)
                    return;

                _presetsDoNotExist = value;
                OnPropertyChanged("PresetsDoNotExist");
            }
        }

        public bool IsNotPtzCamera
        {
            get
            {
                return (!_isConnectionProgress && !_isPtzCamera);
            }
            set
            {
                // The guard passes when the new value would actually flip the state. For example,
                // with _isPtzCamera true, setting IsNotPtzCamera to true stores false and notifies
                // both flags.
                if (_isPtzCamera == value)
                {
                    _isPtzCamera = !value;
                    OnPropertyChanged("IsPtzCamera");
                    OnPropertyChanged("IsNotPtzCamera");
                }
            }
        }

        void IsPtzCameraBackgroundWorkerDoWork(Object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            // Fields are written directly from the worker thread without notifications; the
            // completed handler raises them afterwards.
            _isPtzCamera = ResolveIsPtzCamera();
            _isConnectionProgress = false;
        }

        void IsPtzCameraBackgroundWorkerRunWorkerCompleted(Object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            // BackgroundWorker raises this on the starting thread when that thread has a
            // synchronization context, such as the WPF dispatcher, so bindings are notified there.
            OnPropertyChanged("IsConnectionProgress");
            OnPropertyChanged("IsPtzCamera");
            OnPropertyChanged("IsNotPtzCamera");
        }

        /// <summary>
        /// Synchrounous call to get the status of a camera supporting PTZ
        /// </summary>
        /// <returns>true if PTZ is supported on the camera</returns>
        bool ResolveIsPtzCamera()
        {
            bool isPtzCamera = false;
            CameraModel cameraModel = CameraModel.Parse(_xmlDeviceConfig);
            if (cameraModel != null)
            {
                CameraPtz ptz = null;
                try
                {
                    // A failure to open the PTZ connection is logged and swallowed, leaving
                    // IsPtzEnabled as parsed from the XML; the connection is disposed either way.
                    try
                    {
                        ptz = new CameraPtz(cameraModel);
                        cameraModel.IsPtzEnabled = ptz.IsPtzEnabled;
                    }
                    catch (Exception ex)
                    {
                        MilestoneVideo.Log.Error(ex);
                    }
                }
                finally
                {
                    if (ptz != null)
                    {
                        ptz.Dispose();
                    }
                }
                // Falls back to the XML value when probing failed; the result is false only when
                // the document could not be parsed at all.
                isPtzCamera = cameraModel.IsPtzEnabled;
            } // If something not working and the model could not be parsed
            return isPtzCamera;
        }
        #endregion
    }
}
