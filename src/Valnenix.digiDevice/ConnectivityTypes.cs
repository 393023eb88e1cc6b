/*
 * Connectivity kind codes with sparse values, where 0 means unsupported.
 */
namespace Valnenix.digiDevice
{
	public enum ConnectivityTypes
	{
		Unsupported = 0,
		Modem = 0x02,
		Network = 0x03,
		WiFi = 0x06,
		Serial = 0x10
	}
}
