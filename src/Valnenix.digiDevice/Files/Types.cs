/*
 * File type codes. Firmware aliases 0x0E, EF aliases 0x01 and DDD aliases 0x02, and
 * DriverCardAnalysis is -1, outside the byte codes.
 */
namespace Valnenix.digiDevice.Files
{
	public enum Types
	{
		DriverCardAnalysis = -1,
		Temp = 0x00,
		DriverCard = 0x01,
		VehicleUnit = 0x02,
		WorkshopCard = 0x03,
		vTachDriverKey = 0x04,
		Custom = 0x0C,
		PortableFirmware = 0x0B,
		UpgradeFirmware = 0x0E,
		LastKnownGoodFirmware = 0x0F,
		Firmware = UpgradeFirmware,
		EF = DriverCard,
		DDD = VehicleUnit
	}
}
