/*
 * Raises DoState with null Args and progress 0 every Intervall milliseconds on the worker thread
 * until Quit sets the flag. Start applies a priority only when the three-argument constructor set
 * one. Quit always returns false.
 */
using System.Threading;

namespace cc.NorlaRix.Threading
{
	public class BackGroundTimer : IBackGroundWork
	{
		public int Intervall;
		private ThreadPriority Priority;
		private bool PrioritySet;
		public BackGroundTimer()
		{
			this.Intervall = 1000;
		}
		public BackGroundTimer(int Intervall)
		{
			this.Intervall = Intervall;
		}
		public BackGroundTimer(int Intervall, ThreadPriority Priority)
		{
			this.Intervall = Intervall;
			this.Priority = Priority;
			this.PrioritySet = true;
		}
		public event IBackGroundWork.DoStateEventHandler DoState;
		private bool IsQuit;
		public bool Quit()
		{
			this.IsQuit = true;
			return default(bool);
		}
		public void Start()
		{
			// An interval of 0 falls back to 1000 ms. A negative value other than -1 makes
			// Thread.Sleep throw.
			if (this.Intervall == 0)
			{
				this.Intervall = 1000;
			}
			if (this.PrioritySet)
			{
				Thread.CurrentThread.Priority = this.Priority;
			}
			while (!this.IsQuit)
			{
				if (!this.IsQuit)
				{
					IBackGroundWork.DoStateEventHandler doStateEventHandler = this.DoState;
					if (doStateEventHandler != null)
					{
						doStateEventHandler(this, new BackGroundWorkEventArgs(null));
					}
				}
				// The flag is checked only after the sleep, so with Intervall 5000 the loop can
				// run up to five seconds after Quit.
				Thread.Sleep(this.Intervall);
			}
		}
	}
}
