/*
 * Runs an IBackGroundWork on a BackgroundWorker thread and turns its activity into three events:
 * Starting, StateChanged and Ended. DoWork first reports a Starting progress and then calls the
 * work's Start, which blocks the worker thread until the work returns. Each DoState the work
 * raises becomes a ReportProgress call. BackgroundWorker then raises ProgressChanged, and later
 * RunWorkerCompleted, on the context captured by RunWorkerAsync: the starting thread when it has a
 * synchronization context, otherwise a pool thread. ProgressChanged and RunWorkerCompleted map
 * these reports to the public events.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Threading;
using Microsoft.VisualBasic.CompilerServices;

namespace cc.NorlaRix.Threading
{
	public class BackGroundJob
	{
		private bool IsStarted;
		private BackgroundWorker _BGW;

		/// <summary>
		/// The setter detaches this job's three handlers from the old worker before it attaches
		/// them to the new one, so replacing the worker never leaves handlers on both.
		/// </summary>
		private BackgroundWorker BGW {
			get {
				return this._BGW;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				DoWorkEventHandler doWorkHandler = new DoWorkEventHandler(this.BGW_DoWork);
				ProgressChangedEventHandler progressHandler = new ProgressChangedEventHandler(this.BGW_ProgressChanged);
				RunWorkerCompletedEventHandler completedHandler = new RunWorkerCompletedEventHandler(this.BGW_RunWorkerCompleted);
				BackgroundWorker bgw = this._BGW;
				if (bgw != null)
				{
					bgw.DoWork -= doWorkHandler;
					bgw.ProgressChanged -= progressHandler;
					bgw.RunWorkerCompleted -= completedHandler;
				}
				this._BGW = value;
				bgw = this._BGW;
				if (bgw != null)
				{
					bgw.DoWork += doWorkHandler;
					bgw.ProgressChanged += progressHandler;
					bgw.RunWorkerCompleted += completedHandler;
				}
			}
		}

		public BackgroundWorker BackgroundWorker {
			get {
				return this.BGW;
			}
		}

		private IBackGroundWork _mWork;
		/// <summary>
		/// Like BGW, the setter moves the DoState subscription from the old work to the new one.
		/// </summary>
		private IBackGroundWork mWork {
			get {
				return this._mWork;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				IBackGroundWork.DoStateEventHandler stateHandler = new IBackGroundWork.DoStateEventHandler(this.Job_DoState);
				IBackGroundWork work = this._mWork;
				if (work != null)
				{
					work.DoState -= stateHandler;
				}
				this._mWork = value;
				work = this._mWork;
				if (work != null)
				{
					work.DoState += stateHandler;
				}
			}
		}
		public IBackGroundWork Work {
			get {
				return this.mWork;
			}
		}
		/// <summary>
		/// The getter returns the priority of the calling thread, not the stored value. The setter
		/// stores mPriority, which is applied only when a State report is handled.
		/// </summary>
		public ThreadPriority Priority {
			get {
				return Thread.CurrentThread.Priority;
			}
			set {
				this.mPriority = value;
			}
		}
		private ThreadPriority mPriority;

		internal BackGroundJob(IBackGroundWork Work)
		{
			this.mPriority = ThreadPriority.Normal;
			this.IsLogging = false;
			// WorkerReportsProgress must be true before any ReportProgress call, or
			// BackgroundWorker throws.
			this.BGW = new BackgroundWorker();
			this.BGW.WorkerReportsProgress = true;
			this.mWork = Work;
		}

		public void Start()
		{
			// A job can start only once; a second call throws.
			if (!this.IsStarted)
			{
				this.IsStarted = true;
				this.BGW.RunWorkerAsync();
				return;
			}
			throw new Exception("Job allready started");
		}

		/// <summary>
		/// Returns the work's own Quit result. IsStarted stays true afterwards, so a later Start
		/// throws.
		/// </summary>
		public bool Quit()
		{
			bool result = this.Work.Quit();
			this.IsStarted = true;
			return result;
		}

		private BackGroundJobEventArgs Args(ActionEnum Action)
		{
			return new BackGroundJobEventArgs
			{
				Action = Action,
				Job = this
			};
		}
		public event StartingEventHandler Starting;
		public event StateChangedEventHandler StateChanged;
		public event EndedEventHandler Ended;
		public delegate void StartingEventHandler(object sender, BackGroundJobEventArgs e);
		public delegate void StateChangedEventHandler(object sender, BackGroundJobEventArgs e);
		public delegate void EndedEventHandler(object sender, BackGroundJobEventArgs e);
		private void BGW_DoWork(object sender, DoWorkEventArgs e)
		{
			// Progress 0 with a BackGroundJobEventArgs as UserState is routed to Starting by
			// BGW_ProgressChanged.
			this.BGW.ReportProgress(0, this.Args(ActionEnum.Starting));
			this.Work.Start();
		}
		private void BGW_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			try
			{
				ActionEnum actionEnum = ActionEnum.State;
				// When UserState is a BackGroundJobEventArgs, its Action selects the event. Any
				// other value leaves State and becomes Args. For example, DoState with percent 40
				// and Args "x" raises StateChanged with PercentProgress 40 and Args "x".
				if (e.UserState is BackGroundJobEventArgs)
				{
					BackGroundJobEventArgs stateArgs = (BackGroundJobEventArgs)e.UserState;
					actionEnum = stateArgs.Action;
					this.Log("Action", Conversions.ToString((int)stateArgs.Action));
				}
				BackGroundJobEventArgs jobArgs = this.Args(actionEnum);
				if (!(e.UserState is BackGroundJobEventArgs))
				{
					jobArgs.Args = RuntimeHelpers.GetObjectValue(e.UserState);
					this.Log("Args.Args", "UserState");
				}
				jobArgs.PercentProgress = e.ProgressPercentage;
				this.Log("PercentProgress", Conversions.ToString(e.ProgressPercentage));
				switch (actionEnum)
				{
				case ActionEnum.Starting:
					StartingEventHandler startingHandler = this.Starting;
					if (startingHandler != null)
					{
						startingHandler(this, jobArgs);
					}
					break;
				case ActionEnum.State:
					// Applies the stored priority to whichever thread runs this handler, on every
					// State report.
					Thread.CurrentThread.Priority = this.mPriority;
					StateChangedEventHandler stateChangedHandler = this.StateChanged;
					if (stateChangedHandler != null)
					{
						stateChangedHandler(this, jobArgs);
					}
					break;
				case ActionEnum.Ending:
					EndedEventHandler endedHandler = this.Ended;
					if (endedHandler != null)
					{
						endedHandler(this, jobArgs);
					}
					break;
				}
			}
			catch (Exception ex)
			{
				// Exceptions thrown by subscribers are recorded as the VB project error, cleared,
				// and passed to Log, so a report never fails.
				ProjectData.SetProjectError(ex);
				this.Log("BGW_ProgressChanged", ex.Message);
				ProjectData.ClearProjectError();
			}
		}
		/// <summary>
		/// Ended is raised here for every run, with progress 0; Args holds the exception thrown
		/// by the work, or nothing when it completed normally.
		/// </summary>
		private void BGW_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			EndedEventHandler endedHandler = this.Ended;
			if (endedHandler != null)
			{
				BackGroundJobEventArgs endedArgs = this.Args(ActionEnum.Ending);
				endedArgs.Args = e.Error;
				endedHandler(this, endedArgs);
			}
			else if (e.Error != null)
			{
				this.Log("BGW_RunWorkerCompleted", e.Error.Message);
			}
		}
		private void Job_DoState(object sender, BackGroundWorkEventArgs e)
		{
			try
			{
				// Runs on the worker thread inside the work's Start. Errors are swallowed here, so
				// the work keeps running.
				this.BGW.ReportProgress(e.PercentProgress, RuntimeHelpers.GetObjectValue(e.Args));
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				this.Log("Job_DoState", ex.Message);
				ProjectData.ClearProjectError();
			}
		}
		internal bool IsLogging;
		private void Log(string Text, string Value)
		{
			if (this.IsLogging)
			{
			}
		}
	}
}
