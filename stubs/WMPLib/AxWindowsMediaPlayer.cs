// Stand-in for the Windows Media Player ActiveX control wrapper. The access UI reaches it as
// TelmeVan.AxWMPLib (a using line) and as AxWMPLib inside the TelmeVan namespaces, which resolves there.
// A plain control around the WMPLib stand-in's player; OcxState is kept, not applied.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using WMPLib;

namespace TelmeVan.AxWMPLib
{
    public class _WMPOCXEvents_PlayStateChangeEvent
    {
        public _WMPOCXEvents_PlayStateChangeEvent(int newState) { this.newState = newState; }
        public int newState;
    }

    public delegate void _WMPOCXEvents_PlayStateChangeEventHandler(object sender, _WMPOCXEvents_PlayStateChangeEvent e);

    public class AxWindowsMediaPlayer : Control, ISupportInitialize
    {
        private readonly WindowsMediaPlayerClass _player = new WindowsMediaPlayerClass();

        public AxWindowsMediaPlayer()
        {
            _player.PlayStateChanged += (s, e) =>
                PlayStateChange?.Invoke(this, new _WMPOCXEvents_PlayStateChangeEvent((int)_player.playState));
        }

        public event _WMPOCXEvents_PlayStateChangeEventHandler PlayStateChange;

        public AxHost.State OcxState { get; set; }

        public string URL
        {
            get { return _player.URL; }
            set { _player.URL = value; }
        }

        public WMPPlayState playState => _player.playState;
        public IWMPControls Ctlcontrols => _player.controls;
        public IWMPMedia currentMedia => _player.currentMedia;

        public void BeginInit() { }
        public void EndInit() { }
    }
}
