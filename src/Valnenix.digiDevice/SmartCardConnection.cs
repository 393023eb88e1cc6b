/*
 * Acts as a card reader for the protocol on a PC/SC reader: ExecuteCommand takes a protocol frame,
 * takes out its instruction and data, and builds the acknowledge reply itself. The card handle is
 * shared with Disconnect under commandLock, so a handle dropped after a card removal is reopened
 * by the next command.
 */
using System;

namespace Valnenix.digiDevice
{
	/// <summary>
	/// A PC/SC card reader. It answers the card reader commands of the protocol itself: acknowledge,
	/// card presence, reset and card commands; the reader has nothing else to offer.
	/// </summary>
	internal class SmartCardConnection : ConnectionBase
	{
		private IntPtr card = IntPtr.Zero;

		public SmartCardConnection(string reader)
			: base(reader)
		{
		}

		public override int DefaultRequestTimeout
		{
			get { return DeviceManager.Settings.SmartCardRequestTimeout; }
		}

		public override void Disconnect()
		{
			lock (commandLock)
			{
				if (card != IntPtr.Zero)
					ObveRix.Utilities.SmartCard.Disconnect(card);
				card = IntPtr.Zero;
			}
		}

		public override byte[] ExecuteCommand(byte[] frame)
		{
			lock (commandLock)
			{
				LastCommandTime = DateTime.UtcNow;
				OnDataSent(new DataEventArgs(frame));
				byte instruction = frame[Protocol.PacketBytePosition.Instruction];
				// The data runs from the data position up to, but not including, the last byte of
				// the frame. For example, a 10-byte frame with the data at position 3 gives 6
				// bytes.
				byte[] data = new byte[frame.Length - Protocol.PacketBytePosition.Data - 1];
				Array.Copy(frame, Protocol.PacketBytePosition.Data, data, 0, data.Length);
				// Acknowledge.Ask never opens the card. IsCardInserted answers from whether this
				// connect left a handle.
				if (card == IntPtr.Zero && instruction != Protocol.Instructions.Acknowledge.Ask)
					card = ObveRix.Utilities.SmartCard.Connect(ConnectionPath);

				switch (instruction)
				{
					case Protocol.Instructions.Acknowledge.Ask:
					case Protocol.Instructions.Card.RequestTimeout:
					case Protocol.Instructions.Card.LEDColor:
						received = Protocol.Acknowledge();
						break;
					case Protocol.Instructions.Card.IsCardInserted:
						received = Protocol.Acknowledge(new byte[] { (byte)(card != IntPtr.Zero ? 1 : 0) });
						break;
					case Protocol.Instructions.Card.Reset:
						if (card == IntPtr.Zero)
							throw new CardRemovedException();
						received = Protocol.Acknowledge(ObveRix.Utilities.SmartCard.Reset(card));
						break;
					case Protocol.Instructions.Card.Command:
						// An empty reply counts as a removed card. Disconnecting clears the
						// handle, so the next command connects again.
						byte[] response = card == IntPtr.Zero ? new byte[0] : ObveRix.Utilities.SmartCard.Transmit(card, data);
						if (response.Length == 0)
						{
							Disconnect();
							throw new CardRemovedException();
						}
						received = Protocol.Acknowledge(response);
						break;
					default:
						received = Protocol.AcknowledgeError(instruction, "Not supported by a PC/SC reader");
						break;
				}
				ProcessReceived();
				return received;
			}
		}
	}
}
