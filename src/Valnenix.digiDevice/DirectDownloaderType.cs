/*
 * Direct downloader transport, serial Bluetooth or Bluetooth LE.
 */
namespace Valnenix.digiDevice
{
	public enum DirectDownloaderType
	{
		SerialBluetooth,
		BluetoothLE
	}
}
