/*
 * Internal callback that applies a configuration from raw bytes.
 */
namespace Valnenix.digiDevice
{
	internal delegate void SetConfiguration(byte[] data);
}
