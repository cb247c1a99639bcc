/*
 * Pulses every elevator floor in a floor group by running a separate single-floor pulse command
 * for each member floor on a background thread, then showing one combined result. Both entry
 * points check permission on the calling thread before starting the thread, and they differ only
 * in whether a fully successful run is still reported.
 */
using TelmeVan.Premisys;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandElevatorFloorGroupPulse : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                Thread thread = new Thread(() => ExecuteForReal(Methods))
                {
                    Name = "CommandElevatorFloorGroupPulse"
                };
                thread.Start();
            }
        }

        public void ExecuteWithSuccessNotification()
        {
            if (CheckPermission())
            {
                Thread thread = new Thread(() => ExecuteForReal(Methods, true))
                {
                    Name = "CommandElevatorFloorGroupPulse"
                };
                thread.Start();
            }
        }
        
        /// <summary>
        /// Floors are processed one after another and each waits for its own result, so a slow
        /// floor delays the rest; the caller's Methods is handed to every per-floor command.
        /// </summary>
        private void ExecuteForReal(IMainFormAccessMethods Methods, bool notifySuccess = false)
        {
            // Grab list of floors
            List<GlobalGroupPoints> points = GlobalGroup.EnumerateGlobalPoints(
                this.PointBO.Node_ID,
                GlobalGroupType.ElevatorFloor);
            
            List<ElevatorFloor> successfulFloors = new List<ElevatorFloor>();
            List<ElevatorFloor> failedFloors = new List<ElevatorFloor>();

            foreach (var point in points)
            {
                ElevatorFloor ef = new ElevatorFloor(point.GlobalGroupPoint_ID);
                CommandElevatorFloorPulse command = new CommandElevatorFloorPulse();
                command.Methods = Methods;
                command.PointBO = ef;

                if (command.ExecuteWithResult())
                {
                    successfulFloors.Add(ef);
                }
                else
                {
                    failedFloors.Add(ef);
                }
            }

            // With no failures the summary is skipped unless success notification was requested;
            // an empty group produces two empty lists and follows the same rule.
            if (!failedFloors.Any() && !notifySuccess)
            {
                return;
            }

            ElevatorFloorGroupAction.DisplayActionResult(successfulFloors, failedFloors);
        }
    }
}
