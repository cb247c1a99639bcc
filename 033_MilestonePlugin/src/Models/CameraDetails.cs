/*
 * Mutable struct of camera fields; assignment copies it, so edits need writing back.
 */
namespace MilestonePlugin.Models
{
    public struct CameraDetails
    {
        public string Desc;
        public string DeviceID;
        public bool IsActive;
        public string Name;
        public bool IsPTZEnabled;
    }
}
