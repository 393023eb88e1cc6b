/*
 * Sleep modes for vTach, coded 0 to 2, where Off is 0.
 */
namespace Valnenix.digiDevice
{
	public enum vTachSleepModes
	{
		Off = 0x00,
		WithIgnition = 0x01,
		ManualWakeup = 0x02
	}
}
