/*
 * Contract for the work a job runs: Start blocks the worker thread, and DoState reports progress.
 */
namespace cc.NorlaRix.Threading
{
	public interface IBackGroundWork
	{
		void Start();
		bool Quit();
		event DoStateEventHandler DoState;
		public delegate void DoStateEventHandler(object sender, BackGroundWorkEventArgs e);
	}
}
