/*
 * Outcome codes returned by ElmebexApiWrapper's live and replay play methods.
 */
namespace TorviTra.Enums
{
    public enum PlayResult
    {
        ConnectionFailed,
        Error,
        NoReplayVideo,
        Success
    }
}
