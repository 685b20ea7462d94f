/*
 * Creates a job for each added work, starts it at once and keeps it in Jobs until it ends. Each
 * job's Starting, StateChanged and Ended events are re-raised with the master as sender. Job_Ended
 * removes the ending job under the list lock before it forwards Ended. Clear asks every listed job
 * to quit, detaches from it and empties the list.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Microsoft.VisualBasic.CompilerServices;

namespace cc.NorlaRix.Threading
{
	public class BackGroundMaster
	{
		private string Text;
		private List<BackGroundJob> mJobs;

		public BackGroundMaster()
		{
		}
		public BackGroundMaster(string Text)
		{
			this.Text = Text;
		}
		public BackGroundMaster(IBackGroundWork BGWork)
		{
			// Starts the work immediately at BelowNormal priority.
			this.Add(BGWork);
		}
		public BackGroundJob Add(IBackGroundWork Work)
		{
			// BelowNormal is the default; BackGroundJob applies it on State reports.
			return this.Add(Work, ThreadPriority.BelowNormal);
		}
		public BackGroundJob Add(IBackGroundWork Work, ThreadPriority Priority)
		{
			BackGroundJob job = new BackGroundJob(Work)
			{
				Priority = Priority
			};
			job.Starting += this.Job_Starting;
			job.StateChanged += this.Job_StateChanged;
			job.Ended += this.Job_Ended;
			// Jobs end on pool threads while others are added: the list is used under its lock.
			lock (this.Jobs)
			{
				this.Jobs.Add(job);
			}
			// The job is added to the list before Start, so even a job that ends at once is found
			// and removed by Job_Ended.
			job.Start();
			return job;
		}
		public void Quit()
		{
			this.Clear();
		}
		public void Clear()
		{
			lock (this.Jobs)
			{
			try
			{
				List<BackGroundJob>.Enumerator enumerator = this.Jobs.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						BackGroundJob current = enumerator.Current;
						// Each job's failure is swallowed, so one failing Quit does not stop the
						// others. If Quit throws, that job's handlers stay attached.
						try
						{
							current.Quit();
							current.Starting -= this.Job_Starting;
							current.StateChanged -= this.Job_StateChanged;
							current.Ended -= this.Job_Ended;
						}
						catch (Exception ex)
						{
							ProjectData.SetProjectError(ex);
							ProjectData.ClearProjectError();
						}
					}
				}
				finally
				{
					enumerator.Dispose();
				}
			}
			catch (Exception ex2)
			{
				ProjectData.SetProjectError(ex2);
				ProjectData.ClearProjectError();
			}
			// The list is emptied even for jobs whose work has not yet returned, and their later
			// Ended no longer reaches this master.
			this.Jobs.Clear();
			}
		}
		public List<BackGroundJob> Jobs {
			get {
				if (this.mJobs == null)
				{
					// Lazy creation gives lock(this.Jobs) a non-null object from the first use.
					this.mJobs = new List<BackGroundJob>();
				}
				return this.mJobs;
			}
		}
		private void Job_Starting(object sender, BackGroundJobEventArgs e)
		{
			StartingEventHandler handler = this.Starting;
			if (handler != null)
			{
				handler(this, e);
			}
		}
		private void Job_StateChanged(object sender, BackGroundJobEventArgs e)
		{
			StateChangedEventHandler handler = this.StateChanged;
			if (handler != null)
			{
				handler(this, e);
			}
		}
		private void Job_Ended(object sender, BackGroundJobEventArgs e)
		{
			lock (this.Jobs)
			{
				// Holds the same lock as Add and Clear, so the removal cannot happen while Clear
				// is enumerating.
				if (this.Jobs.Contains(e.Job))
				{
					this.Jobs.Remove(e.Job);
				}
			}
			EndedEventHandler handler = this.Ended;
			if (handler != null)
			{
				handler(this, e);
			}
		}
		public event StartingEventHandler Starting;
		public event StateChangedEventHandler StateChanged;
		public event EndedEventHandler Ended;
		public delegate void StartingEventHandler(object sender, BackGroundJobEventArgs e);
		public delegate void StateChangedEventHandler(object sender, BackGroundJobEventArgs e);
		public delegate void EndedEventHandler(object sender, BackGroundJobEventArgs e);
	}
}
