/*
 * Since-last default byte, with All as 0xFF and LastNinetyDays as 0x00.
 */
namespace Valnenix.digiDevice
{
	public enum SinceLastDefault : byte
	{
		All = 0xFF,
		LastNinetyDays = 0x00
	}
}
