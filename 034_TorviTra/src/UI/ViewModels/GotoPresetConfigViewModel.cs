/*
 * Backs the editor for a go-to-preset action. It loads the camera's preset list from the device
 * XML, picks the preset to show, and turns the chosen preset id back into action XML through
 * ToXml. Whether the camera supports PTZ is worked out on a BackgroundWorker started in the
 * constructor. Until that finishes, IsConnectionProgress is true and both IsPtzCamera and
 * IsNotPtzCamera read false. The worker writes the two backing fields directly, and the completion
 * handler then raises change notifications for all three flags, so bindings refresh only once the
 * check is done.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using TorviTra.Actions;
using TorviTra.ElmebexAPI;
using TorviTra.Models;
using ElmebexVideo;
using PluginSupport.ViewModels;
using System.Xml.Linq;

namespace TorviTra.UI.ViewModels
{
    public class GotoPresetConfigViewModel : NotifyPropertyChangedBase
    {
        private string _presetId;
        private bool _isConnectionProgress;
        /// <summary>
        /// Kept so the background check can parse the device configuration again on the worker
        /// thread.
        /// </summary>
        private readonly XDocument _xmlDeviceConfig;
        private bool _isPtzCamera;
        private List<Preset> _presets;
        private Preset _selectedPreset;
        private int _index;


        public List<Preset> Presets
        {
            get => _presets;
            set
            {
                if (_presets != value)
                {
                    _presets = value;
                    OnPropertyChanged(nameof(Presets));
                }
            }
        }
        public Preset SelectedPreset
        {
            get => _selectedPreset;
            set
            {
                if (_selectedPreset != value)
                {
                    _selectedPreset = value;
                    // Writes the backing fields directly, so picking a preset changes PresetId and
                    // Index without raising their change notifications; only SelectedPreset is
                    // announced.
                    _presetId = _selectedPreset.Id;
                    _index = _selectedPreset.Index;
                    OnPropertyChanged(nameof(SelectedPreset));
                }
            }
        }
        public string PresetId
        {
            get => _presetId;
            set
            {
                if (_presetId != value)
                {
                    _presetId = value;
                    OnPropertyChanged(nameof(PresetId));
                }
            }
        }
        public int Index
        {
            get => _index;
            set
            {
                if (_index != value)
                {
                    _index = value;
                    OnPropertyChanged(nameof(Index));
                }
            }
        }


        public GotoPresetConfigViewModel(GotoPresetAction action, XDocument xmlDeviceConfig)
        {
            // Set before the worker starts, so both PTZ flags read false while the check runs.
            IsConnectionProgress = true;

            _xmlDeviceConfig = xmlDeviceConfig;


            var camera = CameraModel.Parse(xmlDeviceConfig);


            // Runs the PTZ check off the calling thread while the preset list below is filled from
            // the camera parsed here.
            var backgroundWorker = new BackgroundWorker();
            backgroundWorker.DoWork += IsPtzCameraBackgroundWorker_DoWork;
            backgroundWorker.RunWorkerCompleted += IsPtzCameraBackgroundWorker_RunWorkerCompleted;
            backgroundWorker.RunWorkerAsync();

            // If the camera fails to parse or has no presets, _presets stays null, and the
            // null-conditional Find below then finds no stored preset.
            if (camera?.Presets!=null)
            {
                _presets = camera.Presets;

                // Defaults the selection to the first preset; an existing action may override it
                // below.
                if (_presets.Count>0)
                    SelectedPreset = Presets[0];
            }


            if (action!=null)
            {
                // Copied even when the id is not in the list, so ToXml keeps the stored id while
                // the selection stays on the first preset.
                PresetId = action.PresetId;
                var storedPreset = _presets?.Find(p => p.Id == action.PresetId);
                if (storedPreset != null)
                    SelectedPreset = storedPreset;
            }
        }


        /// <summary>
        /// Builds the action XML from PresetId only; Index is not part of it.
        /// </summary>
        public XDocument ToXml => GotoPresetAction.GeneratePresetActionXml(PresetId);

        public bool IsConnectionProgress 
        {
            get => _isConnectionProgress;
            set
            {
                if (_isConnectionProgress != value)
                {
                    _isConnectionProgress = value;
                    OnPropertyChanged(nameof(IsConnectionProgress));
                }
            }
        }
        public bool IsPtzCamera 
        {
            // For example, while the check runs (_isConnectionProgress true) this is false
            // whatever _isPtzCamera holds, and so is IsNotPtzCamera.
            get => !_isConnectionProgress && _isPtzCamera;
            set
            {
                if (_isPtzCamera != value)
                {
                    _isPtzCamera = value;
                    OnPropertyChanged(nameof(IsPtzCamera));
                    OnPropertyChanged(nameof(IsNotPtzCamera));
                }
            }
        }
        public bool IsNotPtzCamera 
        {
            get => !_isConnectionProgress && !_isPtzCamera;
            set
            {
                // Equal values mean the request contradicts the current state, so the flag is
                // flipped; setting true while _isPtzCamera is true makes it false.
                if (_isPtzCamera == value)
                {
                    _isPtzCamera = !value;
                    OnPropertyChanged(nameof(IsPtzCamera));
                    OnPropertyChanged(nameof(IsNotPtzCamera));
                }
            }
        }




        private void IsPtzCameraBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // Runs on the worker thread and bypasses the property setters, so no notification is
            // raised here; the completion handler raises them.
            _isPtzCamera = ResolveIsPtzCamera();
            _isConnectionProgress = false;
        }

        private void IsPtzCameraBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            OnPropertyChanged(nameof(IsConnectionProgress));
            OnPropertyChanged(nameof(IsPtzCamera));
            OnPropertyChanged(nameof(IsNotPtzCamera)); //Inverse of IsPtzCamera
        }

        private bool ResolveIsPtzCamera()
        {
            var rv = false;
            // Parses the stored XML again rather than reusing the camera from the constructor.
            var camera = CameraModel.Parse(_xmlDeviceConfig);


            if (camera != null)
            {
                CameraPtz ptz = null;


                // Opening a PTZ connection can throw; the error is logged and camera.IsPtzEnabled
                // keeps the value parsed from the XML.
                try
                {
                    ptz = new CameraPtz(camera);
                    camera.IsPtzEnabled = ptz.IsPtzEnabled;
                }
                catch (Exception ex)
                {
                    Log.Error(ex);
                }
                finally
                {
                    // Disposed on success and after a failure alike, since the object is only
                    // needed for this one read.
                    ptz?.Dispose();
                }


                rv = camera.IsPtzEnabled;
            }


            return rv;
        }
    }
}
