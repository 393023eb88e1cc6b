using System;
using Valnenix.System;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// A connection to a device that carries the 0x55 frames built by <see cref="Protocol"/> and
	/// takes the device's acknowledge frames apart.
	/// </summary>
	internal abstract class ConnectionBase
	{
		protected readonly object commandLock = new object();
		/// <summary>
		/// The whole reply frame as read; after <see cref="ProcessReceived"/> only its data.
		/// </summary>
		protected byte[] received;
		protected DateTime timeout;

		protected ConnectionBase(string connectionPath)
		{
			ConnectionPath = connectionPath;
			RequestTimeout = DefaultRequestTimeout;
		}

		public string ConnectionPath { get; private set; }

		public DateTime LastCommandTime { get; protected set; }

		/// <summary>
		/// Seconds to wait for the reply to a command.
		/// </summary>
		public int RequestTimeout { get; set; }

		public virtual int DefaultRequestTimeout
		{
			get { return DeviceManager.Settings.HIDDefaultRequestTimeout; }
		}

		public event EventHandler BatteryLow;
		public event DataEventHandler DataReceived;
		public event DataEventHandler DataSent;

		public virtual bool Connect()
		{
			return true;
		}

		public virtual void Disconnect()
		{
		}

		/// <summary>
		/// Sends a frame and returns the data of the device's acknowledge.
		/// </summary>
		public abstract byte[] ExecuteCommand(byte[] frame);

		protected void OnDataSent(DataEventArgs e)
		{
			DataEventHandler handler = DataSent;
			if (handler != null)
				handler(this, e);
		}

		protected void OnDataReceived(DataEventArgs e)
		{
			DataEventHandler handler = DataReceived;
			if (handler != null)
				handler(this, e);
		}

		/// <summary>
		/// Checks the reply frame in <see cref="received"/> (header, length, checksum), leaves its data
		/// there and throws for the acknowledges that report a fault. Battery low still carries the
		/// reply, and raises <see cref="BatteryLow"/>.
		/// </summary>
		protected void ProcessReceived()
		{
			OnDataReceived(new DataEventArgs(received));
			received = ParseReply(received, () =>
			{
				EventHandler handler = BatteryLow;
				if (handler != null)
					handler(this, EventArgs.Empty);
			});
		}

		internal static byte[] ParseReply(byte[] frame, Action batteryLow)
		{
			if (frame.Length < Protocol.PacketBytePosition.Data + 1 || frame[Protocol.PacketBytePosition.Header] != Protocol.Packet.Header
				|| ByteArray.ToUInt16(frame, Protocol.PacketBytePosition.Length) != frame.Length - Protocol.PacketBytePosition.Data - 1)
				throw new ProtocolMismatchException();
			if (!Protocol.Packet.CheckChecksum(frame))
				throw new ChecksumFailureException();

			byte[] data = ByteArray.Subbyte(frame, Protocol.PacketBytePosition.Data, frame.Length - Protocol.PacketBytePosition.Data - 1);
			switch (frame[Protocol.PacketBytePosition.Instruction])
			{
				case Protocol.Instructions.Acknowledge.OK:
					return data;
				case Protocol.Instructions.Acknowledge.BatteryLow:
					batteryLow();
					return data;
				case Protocol.Instructions.Acknowledge.ChecksumFailure:
					throw new ChecksumFailureException();
				case Protocol.Instructions.Acknowledge.Error:
					throw new AcknowledgeErrorException(data[0], data[1], ByteArray.ToIA5String(data, 2, data.Length - 2));
				case Protocol.Instructions.Acknowledge.Failure:
					throw new AcknowledgeFailureException();
				default:
					throw new ProtocolMismatchException();
			}
		}
	}
}
