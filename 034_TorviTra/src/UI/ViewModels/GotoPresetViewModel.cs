/*
 * Shows a camera's preset list for live video and moves the camera to a preset when
 * GotoPresetCommand runs. The PTZ wrapper and the presets come from the VideoControlViewModel
 * passed in. Each move goes to a BackgroundWorker, so the camera call does not block the caller,
 * and the worker's busy flag lets only one move run at a time. No completion handler is attached,
 * so nothing reports when a move ends.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Input;
using TorviTra.ElmebexAPI;
using TorviTra.Models;
using PluginSupport.Commands;
using PluginSupport.ViewModels;

namespace TorviTra.UI.ViewModels
{
    public class GotoPresetViewModel : NotifyPropertyChangedBase
    {
        private string _presetId;
        /// <summary>
        /// Supplied by the VideoControlViewModel; this class only calls GotoPreset on it.
        /// </summary>
        private readonly CameraPtz _cameraPtz;
        private readonly BackgroundWorker _selectPresetWorker;
        private RelayCommand<string> _gotoPresetCommand;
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
                    // Updates the backing fields without raising PresetId or Index notifications.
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


        public GotoPresetViewModel(VideoControlViewModel videoControlViewModel)
        {
            _cameraPtz = videoControlViewModel.PtzWrapper;

            if (videoControlViewModel.CameraModel.Presets != null)
            {
                // Uses the camera model's own list instance; a null list leaves Presets null and
                // nothing selected.
                _presets = videoControlViewModel.CameraModel.Presets;

                if (_presets.Count > 0)
                    SelectedPreset = Presets[0];
            }


            // One worker serves every move; it can start again once IsBusy clears.
            _selectPresetWorker = new BackgroundWorker();
            _selectPresetWorker.DoWork += SelectPresetWorker_DoWork;
        }

        public ICommand GotoPresetCommand
        {
            // Created on first read and reused; the command parameter is the preset id handed to
            // GotoPreset.
            get => _gotoPresetCommand ?? (_gotoPresetCommand = new RelayCommand<string>(GotoPreset));
        }

        /// <summary>
        /// The worker runs one job at a time; calling again while a request is still in flight
        /// is ignored.
        /// </summary>
        public void GotoPreset(string presetId)
        {
            if (_selectPresetWorker.IsBusy)
                return;
            _selectPresetWorker.RunWorkerAsync(presetId);
        }

        private void SelectPresetWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // Moves to the preset id that the command passed to the worker.
            _cameraPtz.GotoPreset((string)e.Argument);
        }
    }
}
