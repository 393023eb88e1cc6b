using System.Threading;

namespace Valvatec.SmartanalysisD.UploadClient.GarnoVan
{
	/// <summary>
	/// Card access with insert/remove events. A monitor thread watches one reader and raises
	/// OnCardInserted / OnCardRemoved on that thread when a card comes or goes.
	/// </summary>
	public abstract class CardBase : ICard
	{
		// How long one wait for a reader state change lasts before the stop flag is checked.
		protected const int WAIT_TIME = 250;

		private volatile bool mRunCardDetection;
		private Thread mThread;

		public event CardInsertedEventHandler OnCardInserted;
		public event CardRemovedEventHandler OnCardRemoved;

		#region ICard members

		public abstract string[] ListReaders();
		public abstract void Connect(string Reader, SHARE ShareMode, PROTOCOL PreferredProtocols);
		public abstract void Disconnect(DISCONNECT Disposition);
		public abstract APDUResponse Transmit(APDUCommand ApduCmd);
		public abstract void BeginTransaction();
		public abstract void EndTransaction(DISCONNECT Disposition);
		public abstract byte[] GetAttribute(uint AttribId);

		public int CardReadersCount()
		{
			return ListReaders().Length;
		}

		#endregion

		public byte[] GetAttribute(SCARD_ATTR_VALUE AttribId)
		{
			return GetAttribute((uint)AttribId);
		}

		/// <summary>
		/// READ BINARY of the selected EF: offset in P1 (high 7 bits) and P2, Le bytes asked.
		/// </summary>
		public APDUResponse ReadBinary(int offset, byte le)
		{
			return Transmit(new APDUCommand(0x00, 0xB0, (byte)((offset >> 8) & 0x7F), (byte)(offset & 0xFF), null, le));
		}

		/// <summary>
		/// Waits up to timeout ms for the reader's state to differ from currentState and returns the
		/// new state (CARD_STATE flags); on time-out or error it returns currentState. Called on the
		/// monitor thread only.
		/// </summary>
		protected abstract uint WaitChangeStatus(string reader, uint currentState, int timeout);

		public void StartCardEvents(string reader)
		{
			StopCardEvents();
			mRunCardDetection = true;
			mThread = new Thread(RunCardDetection);
			mThread.IsBackground = true;
			mThread.Start(reader);
		}

		public void StopCardEvents()
		{
			mRunCardDetection = false;
			if (mThread != null && mThread != Thread.CurrentThread)
			{
				mThread.Join(4 * WAIT_TIME);
			}
			mThread = null;
		}

		private void RunCardDetection(object reader)
		{
			uint state = (uint)CARD_STATE.UNAWARE;
			bool present = false;
			while (mRunCardDetection)
			{
				state = WaitChangeStatus((string)reader, state, WAIT_TIME) & ~(uint)CARD_STATE.CHANGED;
				bool nowPresent = (state & (uint)CARD_STATE.PRESENT) != 0 && (state & (uint)CARD_STATE.MUTE) == 0;
				if (nowPresent == present || !mRunCardDetection)
				{
					continue;
				}
				present = nowPresent;
				if (present)
				{
					OnCardInserted?.Invoke();
				}
				else
				{
					OnCardRemoved?.Invoke();
				}
			}
		}
	}
}
