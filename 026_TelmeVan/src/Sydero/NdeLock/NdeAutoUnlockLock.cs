using System;
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.NdeLock
{
    /// <summary>
    /// Scheduled auto-unlock entry of an NDE lock. 
    /// </summary>
    [DataContract]
    public class NdeAutoUnlockLock
    {
        /// <summary>
        /// Decription: Action to be performed at scheduled Time. Refer NDE-EventCodes chapter. Please refer the Schedule calendar time stamps section for timezone and DST handling.
        /// Max. length: 30 chars
        /// </summary>
        [DataMember(Name = "action")]
        public string Action { get; set; }

        /// <summary>
        /// Description: Hour portion of time of the day to begin the Job
        /// Range: 0 to 23
        /// </summary>
        [DataMember(Name ="strtHr")]
        public int StrtHr { get; set; }

        /// <summary>
        /// Description: Minute portion of time of the day to begin the Job
        /// Range: 0 to 59
        /// </summary>
        [DataMember(Name = "strtMn")]
        public int StrtMn { get; set; }

        /// <summary>
        /// Description: Days of the Week. Possible values
        /// "Su"  -Sun;
        /// "Mo" -Mon;
        /// "Tu" -Tue;
        /// "We" - Wed;
        /// "Th" -Thu;
        /// "Fr" -Fri;
        /// "Sa" -Sat;
        /// "Ho" -Holiday;
        /// Max. length- 2 chars 
        /// </summary>
        [DataMember(Name = "days")]
        public string[] Days { get; set; }

        /// <summary>
        /// Return a readable string representation of the object
        /// </summary>
        public override string ToString()
        {
            // Days must not be null, or the loop throws. Example: Days {"Mo","Tu"}, 8, 30 and
            // action "X" give " [ Mo Tu ] StrtHr:8 StrtMn:30 actionX". Note there is no separator
            // after "action".
            var sb = new StringBuilder();
            sb.Append(" [");

            foreach (string day in Days)
            {
                sb.Append(" " + day);
            }
            sb.Append(" ]");
            sb.Append(" StrtHr:" + StrtHr);
            sb.Append(" StrtMn:" + StrtMn);

            sb.Append(" action" + Action);
            return sb.ToString();
        }

    }
}
