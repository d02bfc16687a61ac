// Stand-in for the Multimedia timer library (Multimedia.Timer, a wrapper of the Windows multimedia
// timer), which no registry serves: a small replacement with only the members DorriRo calls. It
// ticks every Period ms on a System.Threading.Timer, and raises Tick through SynchronizingObject
// (BeginInvoke) when one is set, else on the timer's thread.
using System;
using System.ComponentModel;

namespace Multimedia
{
    /// <summary>Periodic is the only mode DorriRo uses.</summary>
    public enum TimerMode { Periodic }

    public class Timer : Component
    {
        private System.Threading.Timer timer;
        private volatile bool running;

        public Timer() { }
        public Timer(IContainer container) { container.Add(this); }

        public event EventHandler Tick;
        public TimerMode Mode { get; set; } = TimerMode.Periodic;
        /// <summary>Time between ticks, in ms.</summary>
        public int Period { get; set; } = 1;
        /// <summary>Kept for the callers; a managed timer has no resolution to set.</summary>
        public int Resolution { get; set; } = 1;
        public ISynchronizeInvoke SynchronizingObject { get; set; }
        public bool IsRunning => running;

        public void Start()
        {
            if (running) return;
            running = true;
            timer = new System.Threading.Timer(OnTimer, null, Period, Period);
        }

        public void Stop()
        {
            if (!running) return;
            running = false;
            timer.Dispose();
            timer = null;
        }

        private void OnTimer(object state)
        {
            EventHandler tick = Tick;
            ISynchronizeInvoke sync = SynchronizingObject;
            if (!running || tick == null) return;
            if (sync != null && sync.InvokeRequired) sync.BeginInvoke(tick, new object[] { this, EventArgs.Empty });
            else tick(this, EventArgs.Empty);
        }

        protected override void Dispose(bool disposing)
        {
            Stop();
            base.Dispose(disposing);
        }
    }
}
