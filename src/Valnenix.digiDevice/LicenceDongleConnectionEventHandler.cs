/*
 * Handler signature for licence dongle connection events.
 */
namespace Valnenix.digiDevice
{
	public delegate void LicenceDongleConnectionEventHandler(object sender, LicenceDongleConnectionEventArgs e);
}
