/*
 * Keeps one shared, process-wide list of card holders with a cursor that PrevRecord and NextRecord
 * step through, clamped at index 0 and the last index; assign AllCardHolders before calling
 * NextRecord or GetRecord.
 */
using TelmeVan.Common.DataContracts;
using System.Collections.Generic;

namespace TelmeVan.APIClient.Objects
{
    public static class CardHolderData
    {
        public static List<IDCardHolder> AllCardHolders { get; set; }
        public static int CurrentRecordIndex { get; set; }

        public static void PrevRecord()
        {
            CurrentRecordIndex--;
            if (CurrentRecordIndex < 0)
            {
                CurrentRecordIndex = 0;
            }
        }

        /// <summary>
        /// With 3 records, index 2 increments to 3, then clamps back to 2.
        /// </summary>
        public static void NextRecord()
        {
            CurrentRecordIndex++;
            if (CurrentRecordIndex > AllCardHolders.Count - 1)
            {
                CurrentRecordIndex = AllCardHolders.Count - 1;
            }            
        }

        public static IDCardHolder GetRecord()
        {
            return AllCardHolders[CurrentRecordIndex];
        } 
    }
}
