/*
 * Byte codes 0 to 6 for Wi-Fi encryption modes, starting with Open.
 */
using System.Security.Cryptography;

namespace Valnenix.digiDevice
{
	public enum Encryption : byte
	{
		Open = 0x00,
		WEP_64bit,
		WEP_128bit,
		WPA_TKIP,
		WPA_AES,
		WPA2_TKIP,
		WPA2_AES
	}
}
