namespace TelmeVan.Access.Common.Queue
{
    /// <summary>
    /// Where a stored command stands in a controller's queue (MercuryCommandQueue.Status, a
    /// tinyint). No file numbers the states; they take the first numbers after 0, the value a
    /// record has when MercuryCommandQueue.Create sets none.
    /// </summary>
    public sealed class QueueStatus
    {
        public static readonly QueueStatus Assigned = new QueueStatus(1);
        public static readonly QueueStatus Retry = new QueueStatus(2);

        private QueueStatus(byte value)
        {
            AsByte = value;
        }

        /// <summary>The value stored in the Status column.</summary>
        public byte AsByte { get; }
    }
}
