namespace TorviTra.Enums
{
    /// <summary>
    /// Video action type
    /// </summary>
    public enum VideoAction : short
    {
        Unknown = -1,
        DisplayLiveVideo = 1,
        DisplayVideoClip = 2,
        GotoPreset = 3 
    }
}
