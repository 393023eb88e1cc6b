/*
 * Internal callback that clears the last download items.
 */
namespace Valnenix.digiDevice
{
	internal delegate void LastDownloadItemsClear();
}
