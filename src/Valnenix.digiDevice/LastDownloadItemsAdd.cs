/*
 * Internal callback that records a registration with its last download time.
 */
namespace Valnenix.digiDevice
{
	internal delegate void LastDownloadItemsAdd(string registration, Valnenix.System.TimeReal lastDownload);
}
