/*
 * Transport of a connected device, USB serial port or USB HID.
 */
namespace Valnenix.digiDevice
{
	public enum ConnectionType
	{
		USBSerialPort,
		USBHid
	}
}
