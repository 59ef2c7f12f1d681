/*
 * Selects whether a Logger writes to files or to the event log.
 */
namespace Util
{
	public enum LogType
	{
		File = 0,
		Event = 1,
	}
}
