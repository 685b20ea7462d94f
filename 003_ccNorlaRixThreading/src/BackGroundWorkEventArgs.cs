/*
 * Carries a payload fixed at construction and a settable progress, default 0, that BackGroundJob
 * passes to ReportProgress.
 */
namespace cc.NorlaRix.Threading
{
	public class BackGroundWorkEventArgs
	{
		public BackGroundWorkEventArgs(object Args)
		{
			this.mArgs = Args;
		}
		public object Args {
			get {
				return this.mArgs;
			}
		}
		public int PercentProgress {
			get {
				return this.mPercentProgress;
			}
			set {
				this.mPercentProgress = value;
			}
		}
		private object mArgs;
		private int mPercentProgress;
	}
}
