/*
 * Internal callback that replaces the entry at a position with Wi-Fi, LAN, server and proxy
 * settings.
 */
namespace Valnenix.digiDevice
{
	internal delegate void WiFiAccessPointsReplace(byte position, WiFiConnection wifi, LANConnection lan, ServerConfiguration server, ProxyServer proxy);
}
