/*
 * Byte-coded choice of which files are deleted automatically, or none.
 */
namespace Valnenix.digiDevice
{
	public enum AutoDeleteMode : byte
	{
		Oldest = 0x00,
		Archived = 0x01,
		Off = 0x02
	}
}
