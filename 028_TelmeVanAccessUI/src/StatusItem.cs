/*
 * A message for a status panel, with text, tooltip, optional image, priority and a display budget
 * in milliseconds. The panel calls BeginDisplay when the item is shown, IncrementDisplay on each
 * tick and PauseDisplay when another item replaces it. Elapsed time adds up across these showings
 * until DisplayTimeFinished reports the budget spent. Empty is a shared placeholder with priority
 * 0. Equality compares hash codes, which come from a per-instance Guid except for items with empty
 * text, empty tooltip and no image.
 */
using System;
using System.Drawing;

namespace TelmeVan.AccessUI
{
    public class StatusItem
    {
        /// <summary>
        /// Default budget of 20000 ms, that is, 20 seconds of total display.
        /// </summary>
        private const int DefaultTimeSpan = 20000;
        protected const byte DefaultPriority = 100;

        private Guid _identifier = Guid.NewGuid();
        private DateTime _displayUpdated;
        private int _totalDisplayTime;
        private bool _paused;

        public DateTime AddedTime { get; private set; }
        public string Text { get; private set; }
        public string ToolTip { get; private set; }
        public int DisplayTime { get; private set; }
        public byte Priority { get; private set; }
        public Image Image { get; private set; }
        public bool DisplayTimeFinished
        {
            get
            {
                // Items built with clearOnTimer false never finish and stay until cleared. For
                // example, with DisplayTime 20000 and ticks every 250 ms, an item finishes after
                // about 80 ticks on screen.
                return this.ClearOnTimer && _totalDisplayTime >= this.DisplayTime;
            }
        }
        public bool ClearOnTimer { get; private set; }

        private static StatusItem _emptyItem;


        [System.ComponentModel.Localizable(false)]
        public StatusItem(string text, string toolTip, int displayTime, byte priority, Image image)
        {
            // Priority 0 is reserved for Empty, which sets it after construction through the
            // private setter.
            if (priority == 0)
            {
                throw new ArgumentException("Priority must be between 1 and 255");
            }

            this.AddedTime = System.DateTime.Now;
            this.Text = text;
            this.ToolTip = toolTip;
            this.DisplayTime = displayTime;
            this.Priority = priority;
            this.Image = image;
            this.ClearOnTimer = true;
            this._totalDisplayTime = 0;
        }

        public StatusItem(string text, string toolTip, int displayTime, byte priority)
            : this(text, toolTip, displayTime, priority, null)
        {
        }

        public StatusItem(string text, string toolTip)
            : this(text, toolTip, StatusItem.DefaultTimeSpan, StatusItem.DefaultPriority)
        {
        }

        public StatusItem(string text, string toolTip, bool clearOnTimer)
            : this(text, toolTip)
        {
            this.ClearOnTimer = clearOnTimer;
        }

        public StatusItem(string text, string toolTip, bool clearOnTimer, byte priority, Image image)
            : this(text, toolTip, StatusItem.DefaultTimeSpan, priority, image)
        {
            this.ClearOnTimer = clearOnTimer;
        }

        public void BeginDisplay()
        {
            this._paused = false;
            this._displayUpdated = System.DateTime.Now;
        }

        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters", MessageId = "System.ApplicationException.#ctor(System.String)", Justification = "This is a development error.")]
        public void IncrementDisplay()
        {
            if (!this._paused)
            {
                DateTime now = System.DateTime.Now;

                // The cast to int counts whole milliseconds since the last update.
                int elapsedTime = (int)(now - this._displayUpdated).TotalMilliseconds;

                this._totalDisplayTime += elapsedTime;

                this._displayUpdated = now;
            }
            else
            {
                throw new ApplicationException("Cannot increment display of paused item");
            }
        }

        public void PauseDisplay()
        {
            if (this != StatusItem.Empty) //don't want to keep track of the empty item's display time
            {
                // Adds the time since BeginDisplay or the last IncrementDisplay. It then marks the
                // item paused, so IncrementDisplay throws until BeginDisplay runs again.
                int frameElapsedTime = (int)(DateTime.Now - this._displayUpdated).TotalMilliseconds;
                this._totalDisplayTime += frameElapsedTime;
                this._paused = true;
            }
        }

        /// <summary>
        /// Built on first read, with clearOnTimer false so it never expires, and with no image so
        /// its hash is 0.
        /// </summary>
        public static StatusItem Empty
        {
            get
            {
                if (StatusItem._emptyItem == null)
                {
                    StatusItem._emptyItem = new StatusItem(string.Empty, string.Empty, false);
                    StatusItem._emptyItem.Image = null;
                    StatusItem._emptyItem.Priority = 0;
                }

                return StatusItem._emptyItem;
            }
        }

        public override string ToString()
        {
            return this.Text;
        }

        public override int GetHashCode()
        {
            // Any item with empty text, empty tooltip and no image hashes to 0, so it equals Empty
            // and every other such item. All other items hash by their own Guid, so two items with
            // identical text are not normally equal.
            if (this.Text == string.Empty && this.ToolTip == string.Empty && this.Image == null)
            {
                return 0;
            }

            return _identifier.GetHashCode();
            
        }

        public override bool Equals(object obj)
        {
            // Equality rests only on the hash codes, which the panel's List Contains and Remove
            // calls rely on; a null argument throws.
            return this.GetHashCode() == obj.GetHashCode();
        }

        
    }
}
