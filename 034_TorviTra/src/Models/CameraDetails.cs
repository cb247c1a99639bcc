namespace TorviTra.Models
{
    public struct CameraDetails
    {
        public string Desc;

        public string DeviceId;

        public string PhysicalId;

        public long GlobalNumber;

        public bool IsActive;

        public string Name;

        /// <summary>
        /// Indicates whether the camera supports Elmebex ptz action commands
        /// </summary>
        public bool IsPtzEnabled;
    }
}
