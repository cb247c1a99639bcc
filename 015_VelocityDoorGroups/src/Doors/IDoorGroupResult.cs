/*
 * Door group operation outcome: a success flag plus success and failure messages.
 */
namespace VelocityDoorGroups.Doors
{
    public interface IDoorGroupResult
    {
        bool Success { get; }
        string SuccessMessage { get; }
        string FailMessage { get; }
    }
}
