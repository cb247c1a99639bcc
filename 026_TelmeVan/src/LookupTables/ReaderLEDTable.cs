/*
 * Holds one reader LED setting row: mode and state ids, on and off colors and times, repeat and
 * beep counts, two line values and a LastModified value, tied to a reader LED id and an SCP id.
 */
namespace TelmeVan.LookupTables
{
    public class ReaderLEDTable
    {
        /// <summary>
        /// Only readerLEDId and scpId are non-nullable, so a null can be passed for any other
        /// value. readerLEDId sits fourth, between offColor and onColor. Eleven int? parameters
        /// share one type, so swapping them positionally compiles, and named arguments avoid that
        /// mistake.
        /// </summary>
        public ReaderLEDTable(
            int? ledModeId,
            int? acrLEDStateId,
            int? offColor,
            int readerLEDId,
            int? onColor,
            int? onTime,
            int? offTime,
            int? lastModified,
            int? repeatCount,
            int? beepCount,
            int? rdiLine1,
            int? rdiLine2,
            int scpId)
        {
            LEDModeId = ledModeId;
            ACRLEDStateId = acrLEDStateId;
            OffColor = offColor;
            ReaderLEDId = readerLEDId;
            OnColor = onColor;
            OnTime = onTime;
            OffTime = offTime;
            LastModified = lastModified;
            RepeatCount = repeatCount;
            BeepCount = beepCount;
            RdiLine1 = rdiLine1;
            RdiLine2 = rdiLine2;
            SCPId = scpId;
        }

        public int? LEDModeId { get; private set; }
        public int? ACRLEDStateId { get; private set; }
        public int? OffColor { get; private set; }
        public int ReaderLEDId { get; private set; }
        public int? OnColor { get; private set; }
        public int? OnTime { get; private set; }
        public int? OffTime { get; private set; }
        public int? LastModified { get; private set; }
        public int? RepeatCount { get; private set; }
        public int? BeepCount { get; private set; }
        public int? RdiLine1 { get; private set; }
        public int? RdiLine2 { get; private set; }
        public int SCPId { get; private set; }
    }
}
