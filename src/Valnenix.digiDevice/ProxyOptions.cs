/*
 * Proxy choice byte: none 0x00, SOCKS4 0x41 or SOCKS5 0x50.
 */
namespace Valnenix.digiDevice
{
	public enum ProxyOptions : byte
	{
		None = 0x00,
		SOCKS4 = 0x41,
		SOCKS5 = 0x50
	}
}
