/*
 * Same names as SinceLastDefault, but with the two byte values swapped.
 */
namespace Valnenix.digiDevice
{
	public enum SinceLastDefaults : byte
	{
		All = 0x00,
		LastNinetyDays = 0xFF
	}
}
