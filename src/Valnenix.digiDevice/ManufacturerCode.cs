/*
 * Manufacturer codes by byte value, where 0x00 is unknown and 0xFF means all.
 */
namespace Valnenix.digiDevice
{
	public enum ManufacturerCode
	{
		Unknown = 0x00,
		ASELSAN = 0x15,
		Intellic = 0x53,
		ContinentalAutomotive = 0xA1,
		StoneridgeElectronics = 0xA2,
		All = 0xFF
	}
}
