// Stand-in for the Windows Media Player COM library (WMPLib), which is Windows-only: the player object,
// its controls, its play state and the current medium's duration, as AlarmAckTrans and
// AlarmAckPriorityProperties use them. It has no sound device here: play and stop set the play state;
// the duration of a WAV file is read from its header.
using System;
using System.IO;

namespace WMPLib
{
    public enum WMPPlayState
    {
        wmppsUndefined = 0,
        wmppsStopped = 1,
        wmppsPaused = 2,
        wmppsPlaying = 3
    }

    public interface IWMPControls
    {
        void play();
        void stop();
    }

    public interface IWMPMedia
    {
        double duration { get; }
    }

    public interface WindowsMediaPlayer
    {
        string URL { get; set; }
        WMPPlayState playState { get; }
        IWMPControls controls { get; }
        IWMPMedia currentMedia { get; }
    }

    public class WindowsMediaPlayerClass : WindowsMediaPlayer, IWMPControls
    {
        private string _url = string.Empty;

        public event EventHandler PlayStateChanged;

        public string URL
        {
            get { return _url; }
            set
            {
                _url = value ?? string.Empty;
                // Setting a URL starts playing it, as the player does.
                SetState(_url.Length == 0 ? WMPPlayState.wmppsStopped : WMPPlayState.wmppsPlaying);
            }
        }

        public WMPPlayState playState { get; private set; } = WMPPlayState.wmppsStopped;
        public IWMPControls controls => this;
        public IWMPMedia currentMedia => new Media(_url);

        public void play()
        {
            if (_url.Length > 0) SetState(WMPPlayState.wmppsPlaying);
        }

        public void stop() => SetState(WMPPlayState.wmppsStopped);

        private void SetState(WMPPlayState state)
        {
            if (playState == state) return;
            playState = state;
            PlayStateChanged?.Invoke(this, EventArgs.Empty);
        }

        private sealed class Media : IWMPMedia
        {
            private readonly string _path;
            public Media(string path) { _path = path; }

            /// <summary>Seconds of sound in a PCM WAV file (data size / byte rate); 0 when it is not one.</summary>
            public double duration
            {
                get
                {
                    if (!File.Exists(_path)) return 0;
                    using (var reader = new BinaryReader(File.OpenRead(_path)))
                    {
                        if (reader.BaseStream.Length < 12 || new string(reader.ReadChars(4)) != "RIFF") return 0;
                        reader.ReadInt32();
                        if (new string(reader.ReadChars(4)) != "WAVE") return 0;
                        int byteRate = 0;
                        while (reader.BaseStream.Position + 8 <= reader.BaseStream.Length)
                        {
                            string id = new string(reader.ReadChars(4));
                            int size = reader.ReadInt32();
                            if (id == "fmt ")
                            {
                                reader.ReadInt32();
                                byteRate = reader.ReadInt32();
                                reader.BaseStream.Seek(size - 8, SeekOrigin.Current);
                            }
                            else if (id == "data")
                                return byteRate == 0 ? 0 : (double)size / byteRate;
                            else
                                reader.BaseStream.Seek(size, SeekOrigin.Current);
                        }
                        return 0;
                    }
                }
            }
        }
    }
}
