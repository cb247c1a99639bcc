/*
 * Holds the display data for one queued controller command. It is built either from a queue update
 * event or from a stored command queue record. Each constructor copies the fields once, and they
 * are read-only afterwards. ControllerName and BackgroundColor are computed anew on each read.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Queue;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    public class QueuedCommandDisplayItem
    {
        /// <summary>
        /// Queue action
        /// </summary>
        public TelmeVan.Access.Eventing.QueuedCommands.QueueAction Action { get; private set; }

        /// <summary>
        /// Command details
        /// </summary>
        public string CommandDetails { get; private set; }

        /// <summary>
        /// Command number
        /// </summary>
        public short CommandNumber { get; private set; }

        /// <summary>
        /// Controller id
        /// </summary>
        public short ControllerId { get; private set; }

        /// <summary>
        /// Controller name.
        /// </summary>
        public string ControllerName
        {
            get
            {
                // Falls back to the localized unknown-controller text when no controller node
                // matches ControllerId. The node lookup runs on every read.
                var controllerName = ResUI.Unknown_Controller;
                var node = TelmeVan.Premisys.Node.GetNode(TelmeVan.Premisys.NodeType.Controller, this.ControllerId);
                if (node != null)
                {
                    controllerName = node.Name;
                }
                return controllerName;
            }
        }

        /// <summary>
        /// Date queued
        /// </summary>
        public DateTime DateQueued { get; private set; }

        /// <summary>
        /// Queue item idx
        /// </summary>
        public long QueueIdx { get; private set; }

        public SolidBrush BackgroundColor
        {
            get
            {
                // A new brush is created on each read: yellow by default, and orange only for
                // command number 3305.
                var background = new SolidBrush(Color.Yellow);
                if (this.CommandNumber == 3305)
                {
                    background = new SolidBrush(Color.Orange);
                }
                return background;
            }
        }


        /// <summary>
        /// Copies every field of the event as it is, including its action.
        /// </summary>
        public QueuedCommandDisplayItem(TelmeVan.Access.Eventing.QueuedCommands.QueuedCommandUpdateEvent queuedEvent)
        {
            this.Action = queuedEvent.Action;
            this.CommandDetails = queuedEvent.CommandDetails;
            this.CommandNumber = queuedEvent.CommandNumber;

            this.ControllerId = queuedEvent.ControllerId;
            this.DateQueued = queuedEvent.DateQueued;
            this.QueueIdx = queuedEvent.QueueIdx;
        }

        public QueuedCommandDisplayItem(TelmeVan.Premisys.MercuryCommandQueue queueItem)
        {
            // The assert checks, in debug builds only, that the stored record is in retry or
            // assigned state. In both states the item is shown with the Retry action.
            Debug.Assert(queueItem.Status == QueueStatus.Retry.AsByte
                     || queueItem.Status == QueueStatus.Assigned.AsByte);
            this.Action = Access.Eventing.QueuedCommands.QueueAction.Retry;
            this.CommandDetails = queueItem.CommandDetails;
            this.CommandNumber = queueItem.CommandNumber;
            this.ControllerId = queueItem.ControllerId;
            this.DateQueued = queueItem.DateQueued;
            this.QueueIdx = queueItem.QueueIdx;
        }
    }

    
}
