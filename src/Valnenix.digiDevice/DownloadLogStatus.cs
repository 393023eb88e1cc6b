/*
 * Byte status of a download log entry, coded 0x00, 0x10 or 0x20.
 */
namespace Valnenix.digiDevice
{
	public enum DownloadLogStatus : byte
	{
		Unknown = 0x0,
		Success = 0x10,
		Fail = 0x20
	}
}
