/*
 * Internal callback that clears the stored Wi-Fi access points.
 */
namespace Valnenix.digiDevice
{
	internal delegate void WiFiAccessPointsClear();
}
