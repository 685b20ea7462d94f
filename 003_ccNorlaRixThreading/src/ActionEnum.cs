/*
 * Selects which job event a progress report raises: Starting, StateChanged or Ended.
 */
namespace cc.NorlaRix.Threading
{
	internal enum ActionEnum
	{
		Starting,
		State,
		Ending
	}
}
