/*
 * Self-test kinds coded 0x01 to 0x04.
 */
namespace Valnenix.digiDevice
{
	public enum SelfTest
	{
		WiFiConnection = 0x01,
		ServerConfiguration = 0x02,
		CompanyCardIdentification = 0x03,
		RunAsAuthentication = 0x04
	}
}
