/*
 * File system kind of a device, numbered 0 to 2.
 */
namespace Valnenix.digiDevice
{
	public enum FileSystem
	{
		Unknown,
		Original,
		SD
	}
}
