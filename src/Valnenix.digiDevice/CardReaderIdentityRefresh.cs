/*
 * Internal callback that returns fresh card reader identity bytes.
 */
namespace Valnenix.digiDevice
{
	internal delegate byte[] CardReaderIdentityRefresh();
}
