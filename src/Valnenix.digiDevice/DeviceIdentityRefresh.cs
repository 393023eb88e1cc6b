/*
 * Internal callback that returns fresh device identity bytes.
 */
namespace Valnenix.digiDevice
{
	internal delegate byte[] DeviceIdentityRefresh();
}
