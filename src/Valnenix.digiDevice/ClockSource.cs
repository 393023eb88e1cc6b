/*
 * Time source choice; Default is -1 and the named sources count up from 0.
 */
namespace Valnenix.digiDevice
{
	public enum ClockSource
	{
		Default = -1,
		TachographUnit,
		GPS,
		Server
	}
}
