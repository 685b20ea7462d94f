/*
 * Job event payload; Action is internal and selects the event raised.
 */
using System;

namespace cc.NorlaRix.Threading
{
	public class BackGroundJobEventArgs : EventArgs
	{
		internal ActionEnum Action;
		public BackGroundJob Job;
		public object Args;
		public int PercentProgress;
	}
}
