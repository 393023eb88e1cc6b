/*
 * Internal callback that clears the download log items.
 */
namespace Valnenix.digiDevice
{
	internal delegate void DownloadLogItemsClear();
}
