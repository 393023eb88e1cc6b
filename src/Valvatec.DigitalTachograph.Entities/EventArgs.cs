/*
 * Delegates and event arguments through which a source device reports the progress of one file
 * read, a finished DigitalFile, the end of a device read, a device exception and low free space.
 * Each argument class takes its values only through its constructors, and its private setters keep
 * them fixed afterwards.
 */
using System;

namespace Valvatec.DigitalTachograph.Entities
{
	public delegate void FileReadProgressEventHandler(object sender, FileReadProgressEventArgs e);

	public delegate void FileReadCompleteEventHandler(object sender, FileReadCompleteEventArgs e);

	public delegate void DeviceReadCompleteEventHandler(object sender, DeviceReadCompleteEventArgs e);

	public delegate void SourceDeviceExceptionEventHandler(object sender, SourceDeviceExceptionEventArgs e);

	/// <summary>
	/// Free space is passed straight as a ulong percentage, without an EventArgs object.
	/// </summary>
	public delegate void DeviceLowFreeSpaceEventHandler(object sender, ulong freeSpacePercent);

	public class FileReadProgressEventArgs : EventArgs
	{
		/// <summary>
		/// Progress of a plain file read: it chains to the full constructor with IsSignature false.
		/// </summary>
		public FileReadProgressEventArgs(string fileIDString, FileReadState readState, int percentComplete)
			: this(fileIDString, false, readState, percentComplete)
		{
		}

		public FileReadProgressEventArgs(string fileIDString, bool isSignature, FileReadState readState, int percentComplete)
		{
			FileIDString = fileIDString;
			IsSignature = isSignature;
			ReadState = readState;
			PercentComplete = percentComplete;
		}

		/// <summary>
		/// A finished file: the event carries the file itself, complete at 100 percent.
		/// </summary>
		public FileReadProgressEventArgs(ElementaryFile fileRead, FileReadState readState)
			: this(fileRead == null ? null : fileRead.FileIDHexString, false, readState, 100)
		{
			// FileRead is set after the chained constructor has filled the other properties.
			// FileIDString comes from the file's hex ID, or is null when no file is given, and
			// PercentComplete is fixed at 100.
			FileRead = fileRead;
		}

		public string FileIDString { get; private set; }

		public bool IsSignature { get; private set; }

		public FileReadState ReadState { get; private set; }

		public int PercentComplete { get; private set; }

		public ElementaryFile FileRead { get; private set; }
	}

	public class FileReadCompleteEventArgs : EventArgs
	{
		public FileReadCompleteEventArgs(DigitalFile file, string originalFilename)
		{
			File = file;
			OriginalFilename = originalFilename;
		}

		public DigitalFile File { get; private set; }

		public string OriginalFilename { get; private set; }
	}

	public class DeviceReadCompleteEventArgs : EventArgs
	{
		public DeviceReadCompleteEventArgs(int filesRead)
		{
			FilesRead = filesRead;
		}

		public int FilesRead { get; private set; }
	}

	public class SourceDeviceExceptionEventArgs : EventArgs
	{
		public SourceDeviceExceptionEventArgs(Exception exception)
		{
			SmartcardException = exception;
		}

		/// <summary>
		/// A plain message is wrapped in an Exception, so handlers can always read
		/// SmartcardException whichever constructor was used.
		/// </summary>
		public SourceDeviceExceptionEventArgs(string message)
			: this(new Exception(message))
		{
		}

		public Exception SmartcardException { get; private set; }
	}

	/// <summary>
	/// The contents are neither a tachograph card file nor a vehicle unit download.
	/// </summary>
	[Serializable]
	public class UnknownDigitalFileTypeException : Exception
	{
		public UnknownDigitalFileTypeException()
			: base("The file is not a known tachograph card or vehicle unit file.")
		{
		}
	}
}
