namespace TorviTra.Enums
{
    public enum DisplayMode
    {
        /// <summary>
        /// LiveView affiches la vidéo streamée en provenance d'une caméra
        /// </summary>
        LiveVideo = 0,

        /// <summary>
        /// Playback mode: enregistrée par le VMS
        /// </summary>
        ReplayRecordedVideo,

        /// <summary>
        /// Replay mode: Streamée en provenance d'un serveur Elmebex
        /// </summary>
        RecordedVideoClip,

        Configuration,
        RecordedVideo
    }
}
