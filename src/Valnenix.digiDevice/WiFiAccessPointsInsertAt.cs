/*
 * Internal callback that inserts an access point entry at a byte position.
 */
namespace Valnenix.digiDevice
{
	internal delegate void WiFiAccessPointsInsertAt(byte position);
}
