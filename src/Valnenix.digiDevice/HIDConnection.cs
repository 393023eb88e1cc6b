using System;
using System.IO;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// A USB HID device, opened through the system's HID layer by its device path.
	/// </summary>
	internal class HIDConnection : ConnectionBase
	{
		private Stream stream;

		public HIDConnection(string path)
			: base(path)
		{
		}

		public override bool Connect()
		{
			if (stream == null)
				stream = ObveRix.Utilities.Hid.Open(ConnectionPath);
			return true;
		}

		public override void Disconnect()
		{
			lock (commandLock)
			{
				if (stream != null)
					stream.Dispose();
				stream = null;
			}
		}

		/// <summary>
		/// Writes the frame and reads the reply: four header bytes, then the data length they give
		/// plus the checksum byte. No reply within <see cref="ConnectionBase.RequestTimeout"/> throws
		/// <see cref="AcknowledgeTimeoutException"/>; a device that has gone throws
		/// <see cref="ConnectionClosedException"/>.
		/// </summary>
		public override byte[] ExecuteCommand(byte[] frame)
		{
			lock (commandLock)
			{
				if (stream == null)
					throw new ConnectionClosedException();
				LastCommandTime = DateTime.UtcNow;
				timeout = LastCommandTime.AddSeconds(RequestTimeout);
				stream.ReadTimeout = RequestTimeout * 1000;
				try
				{
					stream.Write(frame, 0, frame.Length);
					OnDataSent(new DataEventArgs(frame));
					byte[] header = Read(Protocol.PacketBytePosition.Data);
					int length = header[Protocol.PacketBytePosition.Length] << 8 | header[Protocol.PacketBytePosition.Length + 1];
					byte[] rest = Read(length + 1);
					received = new byte[header.Length + rest.Length];
					header.CopyTo(received, 0);
					rest.CopyTo(received, header.Length);
				}
				catch (IOException)
				{
					if (DateTime.UtcNow >= timeout)
						throw new AcknowledgeTimeoutException();
					throw new ConnectionClosedException();
				}
				catch (ObjectDisposedException)
				{
					throw new ConnectionClosedException();
				}
				ProcessReceived();
				return received;
			}
		}

		private byte[] Read(int count)
		{
			byte[] buffer = new byte[count];
			for (int offset = 0, read; offset < count; offset += read)
				if ((read = stream.Read(buffer, offset, count - offset)) == 0)
					throw new ConnectionClosedException();
			return buffer;
		}
	}
}
