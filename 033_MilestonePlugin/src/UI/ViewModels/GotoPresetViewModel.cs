/*
 * Drives the preset picker in a live view. The camera's preset list comes from the video control
 * view model, and the first preset is preselected. GotoPresetCommand or GotoPreset moves the
 * camera to a preset on a BackgroundWorker through the shared CameraPtz. Only one move runs at a
 * time.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Input;

using MilestonePlugin.Models;

using PluginSupport.Commands;
using PluginSupport.ViewModels;

using VideoOS.Platform;

namespace MilestonePlugin.UI.ViewModels
{
    public class GotoPresetViewModel : NotifyPropertyChangedBase
    {
        /// <summary>
        /// Taken from the video control view model and shared with it; this class never disposes
        /// it.
        /// </summary>
        CameraPtz _cameraPtz;
        BackgroundWorker _selectPresetWorker;

        RelayCommand<int> _gotoPresetCommand;

        List<Preset> _presets;
        Preset _selectedPreset;
        int _index;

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

                if (value == null)
                    return;

                // Use the already validated value
                _selectedPreset = value;
                _index = _selectedPreset.Index;
                OnPropertyChanged("SelectedPreset");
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

        public GotoPresetViewModel(VideoControlViewModel videoControlViewModel)
        {
            _cameraPtz = videoControlViewModel.PtzWrapper;

            // Setup the preset list
            if (videoControlViewModel.CameraModel.Presets != null)
            {
                _presets = videoControlViewModel.CameraModel.Presets;

                //is there at least one to use for initial value to avoid single return
                if (_presets.Count > 0)
                {
                    SelectedPreset = Presets[0];
                }
            }

            _selectPresetWorker = new BackgroundWorker();
            _selectPresetWorker.DoWork += SelectPresetWorkerDoWork;
        }

        public ICommand GotoPresetCommand
        {
            get
            {
                if (_gotoPresetCommand == null)
                {

                    // Created on first read and cached, so every binding gets the same command
                    // instance.
                    _gotoPresetCommand = new RelayCommand<int>((int presetId) => GotoPreset(presetId));
                }
                return _gotoPresetCommand;
            }
        }

        public void GotoPreset(int presetId)
        {
            // A call while the previous move is still running is ignored.
            if (_selectPresetWorker.IsBusy)
                return;
            _selectPresetWorker.RunWorkerAsync(presetId);
        }

        void SelectPresetWorkerDoWork(Object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            // The argument is used as a position in Presets, not matched against a preset's Index:
            // 2 moves to the third preset in the list. The move call runs on the worker thread.
            FQID fqid = Presets[(int)e.Argument].Id;
            _cameraPtz.GotoPreset(fqid);
        }
    }
}
