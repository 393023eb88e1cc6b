/*
 * Implements CardBase's card operations on the PC/SC API. One context serves reader listing,
 * connecting, transmitting, transactions and attributes; WaitChangeStatus opens a second context
 * on its first call, from the monitor thread. Connect must come before Transmit, the transaction
 * calls and GetAttribute, which all use the handle it stores. On Unix, DWORDs go out pointer-sized
 * and the pcsclite structure layouts are used; elsewhere the Windows layouts are used. Most result
 * codes go through Check, which throws.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

namespace Valvatec.SmartanalysisD.UploadClient.GarnoVan
{
	/// <summary>
	/// PC/SC card access through winscard.dll. Under Mono the assembly's dllmap
	/// (Valvatec.SmartanalysisD.UploadClient.GarnoVan.dll.config) maps winscard.dll to pcsclite
	/// (libpcsclite.so.1). pcsclite's DWORD and LONG are C longs, 8 bytes on 64-bit Linux, so DWORD
	/// arguments are passed pointer-sized (a 64-bit Windows callee reads the low half), and the two
	/// structures are marshalled in pcsclite's layout there.
	/// </summary>
	public class CardNative : CardBase
	{
		private const string WINSCARD_DLL = "winscard.dll";

		private const int SCARD_S_SUCCESS = 0;
		/// <summary>
		/// Returned by SCardGetStatusChange when nothing changed within the time-out.
		/// </summary>
		private const int SCARD_E_TIMEOUT = unchecked((int)0x8010000A);
		/// <summary>
		/// Lets ListReaders return an empty array instead of throwing.
		/// </summary>
		private const int SCARD_E_NO_READERS_AVAILABLE = unchecked((int)0x8010002E);

		// pcsclite: MAX_ATR_SIZE.
		private const int PCSC_MAX_ATR_SIZE = 33;

		/// <summary>
		/// Selects the pcsclite structure layouts in Transmit and WaitChangeStatus.
		/// </summary>
		private static readonly bool IsPcscLite = Environment.OSVersion.Platform == PlatformID.Unix;

		private readonly IntPtr mContext;
		/// <summary>
		/// Zero until WaitChangeStatus first runs.
		/// </summary>
		private IntPtr mMonitorContext;
		/// <summary>
		/// Zero while no card is connected, which Disconnect checks.
		/// </summary>
		private IntPtr mCard;
		/// <summary>
		/// The protocol SCardConnect chose; it is sent back in the send PCI of each Transmit.
		/// </summary>
		private uint mActiveProtocol;

		#region winscard

		[DllImport(WINSCARD_DLL)]
		private static extern int SCardEstablishContext(IntPtr dwScope, IntPtr pvReserved1, IntPtr pvReserved2, ref IntPtr phContext);

		[DllImport(WINSCARD_DLL, CharSet = CharSet.Ansi)]
		private static extern int SCardListReaders(IntPtr hContext, string mszGroups, byte[] mszReaders, ref IntPtr pcchReaders);

		[DllImport(WINSCARD_DLL, CharSet = CharSet.Ansi)]
		private static extern int SCardConnect(IntPtr hContext, string szReader, IntPtr dwShareMode, IntPtr dwPreferredProtocols,
		                                       ref IntPtr phCard, ref IntPtr pdwActiveProtocol);

		[DllImport(WINSCARD_DLL)]
		private static extern int SCardDisconnect(IntPtr hCard, IntPtr dwDisposition);

		[DllImport(WINSCARD_DLL)]
		private static extern int SCardBeginTransaction(IntPtr hCard);

		[DllImport(WINSCARD_DLL)]
		private static extern int SCardEndTransaction(IntPtr hCard, IntPtr dwDisposition);

		/// <summary>
		/// Windows layout of the send PCI; the receive PCI is passed as IntPtr.Zero, so it is not
		/// asked for.
		/// </summary>
		[DllImport(WINSCARD_DLL)]
		private static extern int SCardTransmit(IntPtr hCard, ref SCard_IO_Request pioSendPci, byte[] pbSendBuffer, IntPtr cbSendLength,
		                                        IntPtr pioRecvPci, byte[] pbRecvBuffer, ref IntPtr pcbRecvLength);

		/// <summary>
		/// The same call with pcsclite's layout.
		/// </summary>
		[DllImport(WINSCARD_DLL)]
		private static extern int SCardTransmit(IntPtr hCard, ref PcscIoRequest pioSendPci, byte[] pbSendBuffer, IntPtr cbSendLength,
		                                        IntPtr pioRecvPci, byte[] pbRecvBuffer, ref IntPtr pcbRecvLength);

		[DllImport(WINSCARD_DLL)]
		private static extern int SCardGetAttrib(IntPtr hCard, IntPtr dwAttrId, byte[] pbAttr, ref IntPtr pcbAttrLen);

		[DllImport(WINSCARD_DLL, CharSet = CharSet.Ansi)]
		private static extern int SCardStatus(IntPtr hCard, byte[] szReaderName, ref IntPtr pcchReaderLen, ref IntPtr pdwState,
		                                      ref IntPtr pdwProtocol, byte[] pbAtr, ref IntPtr pcbAtrLen);

		[DllImport(WINSCARD_DLL, CharSet = CharSet.Ansi)]
		private static extern int SCardGetStatusChange(IntPtr hContext, IntPtr dwTimeout, [In, Out] SCard_ReaderState[] rgReaderStates, IntPtr cReaders);

		[DllImport(WINSCARD_DLL, CharSet = CharSet.Ansi)]
		private static extern int SCardGetStatusChange(IntPtr hContext, IntPtr dwTimeout, [In, Out] PcscReaderState[] rgReaderStates, IntPtr cReaders);

		// pcsclite's SCARD_IO_REQUEST: two unsigned longs.
		[StructLayout(LayoutKind.Sequential)]
		private struct PcscIoRequest
		{
			/// <summary>
			/// With 8-byte longs both fields take 8 bytes, so the structure is 16 bytes, against 8
			/// for two uints.
			/// </summary>
			public IntPtr m_dwProtocol;
			public IntPtr m_cbPciLength;
		}

		// pcsclite's SCARD_READERSTATE: unsigned long fields and a 33-byte ATR.
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
		private struct PcscReaderState
		{
			/// <summary>
			/// Marshalled as an ANSI char pointer, as the CharSet says.
			/// </summary>
			public string m_szReader;
			public IntPtr m_pvUserData;
			public IntPtr m_dwCurrentState;
			public IntPtr m_dwEventState;
			public IntPtr m_cbAtr;

			/// <summary>
			/// The array must hold exactly 33 bytes to be marshalled, which WaitChangeStatus
			/// ensures by allocating it.
			/// </summary>
			[MarshalAs(UnmanagedType.ByValArray, SizeConst = PCSC_MAX_ATR_SIZE)] public byte[] m_rgbAtr;
		}

		#endregion

		public CardNative()
		{
			// Throws through Check when SCardEstablishContext fails.
			mContext = EstablishContext();
		}

		public override string[] ListReaders()
		{
			IntPtr length = IntPtr.Zero;
			// The first call passes no buffer and only asks for the length needed.
			int rc = SCardListReaders(mContext, null, null, ref length);
			if (rc == SCARD_E_NO_READERS_AVAILABLE)
			{
				return new string[0];
			}
			Check(rc, "SCardListReaders");
			// The length counts characters, every NUL included, one byte each under the ANSI call.
			byte[] readers = new byte[(int)length];
			Check(SCardListReaders(mContext, null, readers, ref length), "SCardListReaders");

			// A multi-string: names ended by NUL, the list ended by an empty name.
			List<string> names = new List<string>();
			int start = 0;
			// Example: "A\0B\0\0" gives A and B; the empty name at the end is skipped, like any
			// other empty piece.
			for (int i = 0; i < (int)length; i++)
			{
				if (readers[i] == 0)
				{
					if (i > start)
					{
						names.Add(Encoding.UTF8.GetString(readers, start, i - start));
					}
					start = i + 1;
				}
			}
			return names.ToArray();
		}

		public override void Connect(string Reader, SHARE ShareMode, PROTOCOL PreferredProtocols)
		{
			// A new connection replaces an open one.
			Disconnect(DISCONNECT.Leave);
			IntPtr card = IntPtr.Zero;
			IntPtr protocol = IntPtr.Zero;
			// The enum values go out pointer-sized through Dword.
			Check(SCardConnect(mContext, Reader, Dword((uint)ShareMode), Dword((uint)PreferredProtocols), ref card, ref protocol), "SCardConnect");
			mCard = card;
			// Only the low 32 bits are kept, whatever the pointer size.
			mActiveProtocol = (uint)(long)protocol;
		}

		public override void Disconnect(DISCONNECT Disposition)
		{
			if (mCard != IntPtr.Zero)
			{
				// The return code is ignored, and the handle is cleared either way.
				SCardDisconnect(mCard, Dword((uint)Disposition));
				mCard = IntPtr.Zero;
			}
		}

		public override APDUResponse Transmit(APDUCommand ApduCmd)
		{
			byte[] command = ApduCmd.ToArray();
			// Room for 256 data bytes plus SW1 SW2, the most a short APDU returns.
			byte[] response = new byte[258];
			// On the way in this is the buffer size; on the way out it is the number of bytes
			// received, which is used to trim the response.
			IntPtr responseLength = Dword((uint)response.Length);
			int rc;
			if (IsPcscLite)
			{
				PcscIoRequest request = new PcscIoRequest();
				request.m_dwProtocol = Dword(mActiveProtocol);
				// Taken from the marshalled layout, so it is 16 where longs are 8 bytes.
				request.m_cbPciLength = Dword((uint)Marshal.SizeOf(typeof(PcscIoRequest)));
				rc = SCardTransmit(mCard, ref request, command, Dword((uint)command.Length), IntPtr.Zero, response, ref responseLength);
			}
			else
			{
				SCard_IO_Request request = new SCard_IO_Request();
				request.m_dwProtocol = mActiveProtocol;
				// 8 bytes, for two uints.
				request.m_cbPciLength = (uint)Marshal.SizeOf(typeof(SCard_IO_Request));
				rc = SCardTransmit(mCard, ref request, command, Dword((uint)command.Length), IntPtr.Zero, response, ref responseLength);
			}
			Check(rc, "SCardTransmit");

			// Trimmed to the count the call wrote back; APDUResponse then splits off the status
			// word.
			byte[] received = new byte[(int)responseLength];
			Array.Copy(response, received, received.Length);
			return new APDUResponse(received);
		}

		public override void BeginTransaction()
		{
			Check(SCardBeginTransaction(mCard), "SCardBeginTransaction");
		}

		public override void EndTransaction(DISCONNECT Disposition)
		{
			Check(SCardEndTransaction(mCard, Dword((uint)Disposition)), "SCardEndTransaction");
		}

		public override byte[] GetAttribute(uint AttribId)
		{
			byte[] attribute = new byte[264];
			IntPtr length = Dword((uint)attribute.Length);
			// On success, length comes back as the attribute's size.
			int rc = SCardGetAttrib(mCard, Dword(AttribId), attribute, ref length);
			// The fallback is used only for the ATR; any other failed attribute goes straight to
			// Check.
			if (rc != SCARD_S_SUCCESS && AttribId == (uint)SCARD_ATTR_VALUE.ATR_STRING)
			{
				// Some reader drivers (vpcd among them) keep the ATR out of the attributes, but
				// every reader reports it in the card status.
				IntPtr readerLength = IntPtr.Zero;
				IntPtr state = IntPtr.Zero;
				IntPtr protocol = IntPtr.Zero;
				// Reset, because the failed call may have changed it.
				length = Dword((uint)attribute.Length);
				// A readerLength of 0 with a null name buffer asks for no reader name.
				rc = SCardStatus(mCard, null, ref readerLength, ref state, ref protocol, attribute, ref length);
			}
			// The message names SCardGetAttrib even when the SCardStatus fallback is the call that
			// failed.
			Check(rc, "SCardGetAttrib");
			byte[] value = new byte[(int)length];
			Array.Copy(attribute, value, value.Length);
			return value;
		}

		protected override uint WaitChangeStatus(string reader, uint currentState, int timeout)
		{
			// The monitor thread has its own context, so a wait never holds up a read.
			if (mMonitorContext == IntPtr.Zero)
			{
				mMonitorContext = EstablishContext();
			}
			int rc;
			uint eventState;
			if (IsPcscLite)
			{
				PcscReaderState[] states = new PcscReaderState[1];
				states[0].m_szReader = reader;
				// The caller's last known state; UNAWARE, which CardBase sends first, makes the
				// call return the present state at once.
				states[0].m_dwCurrentState = Dword(currentState);
				// It must be allocated at full size, or the by-value array cannot be marshalled.
				states[0].m_rgbAtr = new byte[PCSC_MAX_ATR_SIZE];
				rc = SCardGetStatusChange(mMonitorContext, Dword((uint)timeout), states, Dword(1));
				// The low 32 bits carry the state flags.
				eventState = (uint)(long)states[0].m_dwEventState;
			}
			else
			{
				SCard_ReaderState[] states = new SCard_ReaderState[1];
				states[0].m_szReader = reader;
				states[0].m_dwCurrentState = currentState;
				// The Windows variant uses a 32-byte ATR here, against pcsclite's 33.
				states[0].m_rgbAtr = new byte[32];
				rc = SCardGetStatusChange(mMonitorContext, Dword((uint)timeout), states, Dword(1));
				eventState = states[0].m_dwEventState;
			}
			if (rc == SCARD_S_SUCCESS)
			{
				return eventState;
			}
			// A time-out has already waited up to timeout ms, so the method returns at once
			// without a change.
			if (rc != SCARD_E_TIMEOUT)
			{
				// The reader or the service is gone for now: wait before asking again.
				Thread.Sleep(timeout);
			}
			// An unchanged state means the monitor loop sees no insert or remove.
			return currentState;
		}

		private static IntPtr EstablishContext()
		{
			IntPtr context = IntPtr.Zero;
			// SCOPE.User asks for a context in the user's scope.
			Check(SCardEstablishContext(Dword((uint)SCOPE.User), IntPtr.Zero, IntPtr.Zero, ref context), "SCardEstablishContext");
			return context;
		}

		// A DWORD passed pointer-sized, zero-extended.
		private static IntPtr Dword(uint value)
		{
			// Example: 0x8010000A becomes the low half of a 64-bit value with an upper half of
			// zero; on 32-bit the same bits go in as a negative int.
			return IntPtr.Size == 8 ? new IntPtr((long)value) : new IntPtr(unchecked((int)value));
		}

		private static void Check(int rc, string function)
		{
			if (rc != SCARD_S_SUCCESS)
			{
				// The code shows as eight hex digits, such as 0x8010000A, the same form as the
				// constants above.
				throw new Exception(function + " failed with PC/SC error 0x" + rc.ToString("X8"));
			}
		}
	}
}
