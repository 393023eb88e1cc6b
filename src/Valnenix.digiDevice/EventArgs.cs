/*
 * Holds the payloads of the library's events: byte traffic, transfer and card-read progress,
 * system device-change notices, arrivals of each device kind, and VU download results. Nearly all
 * keep their values behind private setters. CardReadProgressEventArgs is the one whose values a
 * handler can change.
 */
using System;
using System.Collections.ObjectModel;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// Bytes sent to or received from a device.
	/// </summary>
	public class DataEventArgs : EventArgs
	{
		/// <summary>
		/// Keeps the array as given, not a copy, so every handler sees, and can alter, the very
		/// bytes the connection sent or read.
		/// </summary>
		public DataEventArgs(byte[] data)
		{
			Data = data;
		}

		public byte[] Data { get; private set; }
	}

	/// <summary>
	/// Progress of a file transfer: Value of Maximum (bytes, pages or blocks as the transfer counts).
	/// </summary>
	public class FileProgressEventArgs : EventArgs
	{
		/// <summary>
		/// The values are stored exactly as passed; nothing checks that value stays within maximum.
		/// </summary>
		public FileProgressEventArgs(int totalSeconds, int maximum, int value)
		{
			TotalSeconds = totalSeconds;
			Maximum = maximum;
			Value = value;
		}

		public int TotalSeconds { get; private set; }
		public int Maximum { get; private set; }
		public int Value { get; private set; }
	}

	public class CardReadProgressEventArgs : EventArgs
	{
		public CardReadProgressEventArgs(string status, int totalSeconds, int maximum, int value)
		{
			Status = status;
			TotalSeconds = totalSeconds;
			Maximum = maximum;
			Value = value;
		}

		/// <summary>
		/// Every handler of one event receives the same instance, so a change made by one handler
		/// is seen by the handlers after it.
		/// </summary>
		public string Status { get; set; }
		public int TotalSeconds { get; set; }
		public int Maximum { get; set; }
		public int Value { get; set; }
	}

	public class DeviceChangeEventArgs : EventArgs
	{
		/// <param name="eventType">The WM_DEVICECHANGE event (wParam).</param>
		/// <param name="deviceType">The dbch_devicetype of the broadcast header.</param>
		public DeviceChangeEventArgs(int eventType, uint deviceType)
		{
			EventType = eventType;
			DeviceType = deviceType;
		}

		public int EventType { get; private set; }
		public uint DeviceType { get; private set; }
	}

	public class DeviceConnectionEventArgs : EventArgs
	{
		public DeviceConnectionEventArgs(Device device)
		{
			Device = device;
		}

		public Device Device { get; private set; }
	}

	public class CardReaderConnectionEventArgs : EventArgs
	{
		public CardReaderConnectionEventArgs(CardReader cardReader)
		{
			CardReader = cardReader;
		}

		public CardReader CardReader { get; private set; }
	}

	public class LicenceDongleConnectionEventArgs : EventArgs
	{
		public LicenceDongleConnectionEventArgs(LicenceDongle licenceDongle)
		{
			LicenceDongle = licenceDongle;
		}

		public LicenceDongle LicenceDongle { get; private set; }
	}

	public class DirectDownloaderConnectionEventArgs : EventArgs
	{
		public DirectDownloaderConnectionEventArgs(DirectDownloader directDownloader)
		{
			DirectDownloader = directDownloader;
		}

		public DirectDownloader DirectDownloader { get; private set; }
	}

	public class BluetoothLEDeviceDiscoveredEventArgs : EventArgs
	{
		public BluetoothLEDeviceDiscoveredEventArgs(string id, string name)
		{
			Id = id;
			Name = name;
		}

		public string Id { get; private set; }
		public string Name { get; private set; }
	}

	/// <summary>
	/// End of a VU download: the files read, or the error that stopped it.
	/// </summary>
	public class DownloadCompleteEventArgs : EventArgs
	{
		/// <summary>
		/// Leaves Files null, so a handler can tell a failure from a success by checking whether
		/// Error is non-null.
		/// </summary>
		public DownloadCompleteEventArgs(Exception error)
		{
			Error = error;
		}

		/// <summary>
		/// Leaves Error null; the collection is stored as passed.
		/// </summary>
		public DownloadCompleteEventArgs(ReadOnlyCollection<byte[]> files)
		{
			Files = files;
		}

		public Exception Error { get; private set; }
		public ReadOnlyCollection<byte[]> Files { get; private set; }
	}

	public class DownloadProgressEventArgs : EventArgs
	{
		public DownloadProgressEventArgs(int bytes)
		{
			Bytes = bytes;
		}

		public int Bytes { get; private set; }
	}

	/// <summary>
	/// This and the next three types carry no data, so the event being raised is the whole message.
	/// </summary>
	public class NetworkedDeviceConnectionEventArgs : EventArgs
	{
	}

	public class FileTransferProgressEventArgs : EventArgs
	{
	}

	public class FileTransferCompleteEventArgs : EventArgs
	{
	}

	public class BatteryLowEventArgs : EventArgs
	{
	}
}
