/*
 * Passphrase encoding, either ASCII text or a hex string.
 */
namespace Valnenix.digiDevice
{
	public enum PassphraseFormat : byte
	{
		ASCII = 0x00,
		HexString = 0x01
	}
}
