/*
 * Handler signature for file transfer completion events.
 */
namespace Valnenix.digiDevice
{
	public delegate void FileTransferCompleteEventHandler(object sender, FileTransferCompleteEventArgs e);
}
