/*
 * Status strip label that rotates through a queue of status items and shows the one with the
 * highest priority. Enqueue adds an item and starts a one-shot 250 ms timer. Each tick calls
 * Process, which adds elapsed time to the shown item, drops it once its display time is used up,
 * picks the next item and updates the label. The timer restarts while anything besides the empty
 * item is queued. The shown item is kept in the label's Tag. A lock guards the queue, which is
 * used both from the timer thread and from callers.
 */
using TelmeVan.Extensions;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Timers;
using System.Windows.Forms;

namespace TelmeVan.AccessUI
{
    internal class StatusBarLabelPanel : ToolStripStatusLabel
    {
        private System.Timers.Timer _timer;

        /// <summary>
        /// When Tag is unset, this stores and returns StatusItem.Empty, so readers always get an
        /// item.
        /// </summary>
        private StatusItem CurrentItem
        {
            get
            {
                if (this.Tag == null)
                {
                    this.Tag = StatusItem.Empty;
                }
                return (StatusItem)this.Tag;
            }
            set
            {
                this.Tag = value;
            }
        }

        #region constructor

        /// <summary>
        /// The empty item is added at construction. ClearItem ignores priority 0, so it never
        /// removes that item, and a count of 1 means nothing real is queued.
        /// </summary>
        private List<StatusItem> _queue = new List<StatusItem>();

        public StatusBarLabelPanel(int width, bool spring)
            : base()
        {
            this.Width = width;
            this.Text = string.Empty;
            this.TextAlign = ContentAlignment.MiddleLeft;
            this.Spring = spring;
            this.ToolTipText = string.Empty;
            this.BorderSides = ToolStripStatusLabelBorderSides.All;
            this.BorderStyle = Border3DStyle.Flat;

            _queue.Add(StatusItem.Empty);

            // Enabled = true starts the timer, so the Stop below keeps it idle until the first
            // Enqueue.
            _timer = new System.Timers.Timer()
            {
                Enabled = true,
                Interval = 250,
                AutoReset = false,
            };
            _timer.Elapsed += _timer_Elapsed;
            _timer.Stop();

            Click += StatusBarLabelPanel_Click;
        }

        #endregion

        #region public methods

        private object _lockQueueAccess = new object();

        public void Enqueue(StatusItem item)
        {
            lock (_lockQueueAccess)
            {
                _queue.Add(item);
            }
            _timer.Start();
        }

        /// <summary>
        /// Priority 0 marks the empty item, which must stay in the queue; null is ignored. Matching
        /// uses StatusItem equality, which compares hash codes.
        /// </summary>
        public void ClearItem(StatusItem item)
        {
            lock (_lockQueueAccess)
            {
                if (item != null && item.Priority > 0)
                {
                    if (_queue.Contains(item))
                    {
                        _queue.Remove(item);
                    }
                }
            }

        }

        public List<T> GetItemsOfType<T>() where T : StatusItem
        {
            var ret = new List<T>();
            lock (_lockQueueAccess)
            {
                foreach (var item in this._queue)
                {
                    if (item is T)
                    {
                        ret.Add((T)item);
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Does nothing until the label sits on a strip, because SetLabelProperties marshals
        /// through Parent.
        /// </summary>
        public void Process()
        {
            if (this.Parent == null)
            {
                return;
            }
            this.UpdateCurrentItem();
            var item = this.ProcessNextItem();
            this.UpdateDisplay(item);
        }

        #endregion

        #region private methods

        /// <summary>
        /// Runs on a thread-pool thread. The timer restarts only while more than the empty item
        /// remains, so an idle panel stops ticking.
        /// </summary>
        private void _timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            _timer.Stop();
            this.Process();
            lock (_lockQueueAccess)
            {
                if (_queue.Count > 1)
                {
                    _timer.Start();
                }
            }
        }

        /// <summary>
        /// IncrementDisplay throws on a paused item. The current item is never left paused: the old
        /// one is paused only as the new one is begun, and PauseDisplay ignores the empty item. An
        /// item whose time is spent leaves the queue here but stays shown until GetDisplayItem
        /// picks a replacement in the same call.
        /// </summary>
        private void UpdateCurrentItem()
        {
            this.CurrentItem.IncrementDisplay();
            if (this.CurrentItem.DisplayTimeFinished)
            {
                this.ClearItem(this.CurrentItem);
            }
        }

        private StatusItem ProcessNextItem()
        {
            var item = this.GetDisplayItem();
            if (item != this.CurrentItem)
            {
                // Stops the outgoing item's clock before the switch.
                this.CurrentItem.PauseDisplay();
            }
            return item;
        }

        private void UpdateDisplay(StatusItem item)
        {
            var itemIsNew = true;

            // Reference comparison: if the same object is picked again, the label stays as it is
            // and the item's clock keeps running.
            if (item == this.CurrentItem)
            {
                itemIsNew = false;
            }

            var prevItem = this.CurrentItem;
            if (itemIsNew)
            {
                prevItem.PauseDisplay();
                item.BeginDisplay();
                this.SetLabelProperties(item);
                this.CurrentItem = item;
            }
        }

        private delegate void VoidStatusItemHandler(StatusItem item);
        private void SetLabelProperties(StatusItem currentItem)
        {
            // Called from the timer thread, so the method re-enters itself through the parent
            // strip's Invoke. Invoke waits until the UI thread has applied the properties.
            if (this.Parent.InvokeRequired)
            {
                var handler = new VoidStatusItemHandler(this.SetLabelProperties);

                this.Parent.Invoke(handler, currentItem);
                return;
            }

            this.Text = currentItem.Text;
            this.ToolTipText = currentItem.ToolTip;
            this.Image = currentItem.Image;

            // Link items switch the label into link mode with their colors. Any other item turns
            // link mode off, so styling from an earlier link does not remain.
            if (currentItem is StatusLinkItem)
            {
                IsLink = true;
                var link = (StatusLinkItem)currentItem;
                LinkColor = link.LinkColor;
                VisitedLinkColor = link.VisitedColor;
                ActiveLinkColor = link.ActiveLinkColor;
            }
            else
            {
                IsLink = false;
            }
        }

        void StatusBarLabelPanel_Click(object sender, EventArgs e)
        {
            // Only link items react to a click: the action runs, then the item leaves the queue,
            // and the label changes at a later Process.
            if (CurrentItem is StatusLinkItem)
            {
                var link = (StatusLinkItem)CurrentItem;
                link.ExecuteAction();
                this.ClearItem(this.CurrentItem);
            }
        }

        /// <summary>
        /// If the current item is still queued, only a strictly higher priority can replace it;
        /// among candidates the highest priority wins, and ties go to the earliest AddedTime. For
        /// example, with the current item at 100 and queued items at 100 and 150, the 150 item is
        /// shown; with only another 100 queued, the current item stays. If the current item is
        /// gone, the best queued item is taken, or the empty item when only that remains.
        /// </summary>
        private StatusItem GetDisplayItem()
        {
            StatusItem ret = StatusItem.Empty;
            lock (_lockQueueAccess)
            {
                if (this._queue.Contains(this.CurrentItem))
                {
                    ret = _queue
                    .Where(i => i.Priority > CurrentItem.Priority)
                    .OrderByDescending(i => i.Priority)
                    .ThenBy(i => i.AddedTime)
                    .FirstOrDefault();

                    if (ret == null)
                    {
                        ret = this.CurrentItem;
                    }
                }
                else
                {
                    if (_queue.Count > 1)
                    {
                        ret = _queue
                        .OrderByDescending(i => i.Priority)
                        .ThenBy(i => i.AddedTime)
                        .First();
                    }
                }
            }
            return ret;
        }

        #endregion
    }
}
