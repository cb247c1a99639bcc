/*
 * Runs a callback during one chosen minute of each hour: a one-shot timer wakes about a second
 * into every minute and compares the clock's minute with the stored one.
 */
using System;
using System.Threading;

namespace TelmeVan.Threading
{
    public class HourlyTimer 
    {
        private readonly Timer _timer;
        private readonly Action _callback;
        private readonly int _minute;

        public HourlyTimer(Action callback, int minute)
        {
            _callback = callback;
            _minute = minute;
            var dt = DateTime.Now;
            // At 12:15:30 this waits 31000 ms, waking near 12:16:01.
            _timer = new Timer(IsItTimeToSendTime, null, (61 - dt.Second) * 1000, -1);
        }

        public void Stop()
        {
            _timer.Change(-1, -1);
        }

        protected void IsItTimeToSendTime(object state)
        {
            var dt = DateTime.Now;
            _timer.Change((61 - dt.Second) * 1000, -1);
            if (dt.Minute == _minute)
            {
                _callback();
            }
        }
    }
}
