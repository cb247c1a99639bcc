/*
 * Records whether a change needs a download to controllers and which controller numbers it
 * touches, and folds several such results into one through MergeChangeResult.
 */
using System.Collections.Generic;
using TelmeVan.Access.Communications.Drivers;

namespace TelmeVan.Access.Common.DownloadStatus
{
    public class DownloadChangeResult
    {
        // the list of locations that where affected by the change.
        public List<short> ControllersAffected { get; set; }
        /// control for pointing if the change requires downloading to controllers.
        public DownloadChangeType ChangeType { get; set; }

        public DownloadChangeResult()
        {
            ControllersAffected = new List<short>();
            ChangeType = DownloadChangeType.NoChange;
        }

        /// <summary>
        /// DownloadRequired is sticky: once either side has it, this result keeps it. Controllers
        /// are copied only while this result requires a download, and duplicates are skipped. For
        /// example, merging Required [2,5] into NoChange [] gives Required [2,5], but merging two
        /// NoChange results copies nothing.
        /// </summary>
        public void MergeChangeResult(DownloadChangeResult mergeItem)
        {
            if (ChangeType !=  DownloadChangeType.DownloadRequired && mergeItem.ChangeType ==  DownloadChangeType.DownloadRequired)
                ChangeType = DownloadChangeType.DownloadRequired;
            if (ChangeType == DownloadChangeType.DownloadRequired)
                foreach (var controller in mergeItem.ControllersAffected)
                {
                    if (!(ControllersAffected.Contains(controller)))
                        ControllersAffected.Add(controller);
                }
        }
    }
}
