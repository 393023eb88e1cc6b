/*
 * Byte-coded download speed setting, Standard 0x01 or Optimised 0x02.
 */
namespace Valnenix.digiDevice
{
	public enum DownloadSpeed : byte
	{
		Standard = 0x01,
		Optimised = 0x02
	}
}
