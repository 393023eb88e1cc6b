// Stand-in for ObveRix.Utilities.SmartCard: PC/SC readers and cards through pcsclite (longs and DWORDs
// are pointer-sized there).
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace ObveRix.Utilities
{
    public static class SmartCard
    {
        private const string PCSC = "libpcsclite.so.1";
        private static readonly IntPtr ScopeSystem = new IntPtr(2), ShareShared = new IntPtr(2), ProtocolT0T1 = new IntPtr(3), ResetCard = new IntPtr(1);

        [DllImport(PCSC)]
        private static extern IntPtr SCardEstablishContext(IntPtr scope, IntPtr reserved1, IntPtr reserved2, out IntPtr context);

        [DllImport(PCSC)]
        private static extern IntPtr SCardListReaders(IntPtr context, string groups, byte[] readers, ref IntPtr length);

        [DllImport(PCSC)]
        private static extern IntPtr SCardConnect(IntPtr context, string reader, IntPtr shareMode, IntPtr protocols, out IntPtr card, out IntPtr activeProtocol);

        [DllImport(PCSC)]
        private static extern IntPtr SCardReconnect(IntPtr card, IntPtr shareMode, IntPtr protocols, IntPtr initialization, out IntPtr activeProtocol);

        [DllImport(PCSC)]
        private static extern IntPtr SCardStatus(IntPtr card, byte[] readerName, ref IntPtr readerLength, out IntPtr state, out IntPtr protocol, byte[] atr, ref IntPtr atrLength);

        [DllImport(PCSC)]
        private static extern IntPtr SCardTransmit(IntPtr card, IntPtr[] sendPci, byte[] send, IntPtr sendLength, IntPtr receivePci, byte[] receive, ref IntPtr receiveLength);

        [DllImport(PCSC)]
        private static extern IntPtr SCardDisconnect(IntPtr card, IntPtr disposition);

        private static IntPtr context;
        private static IntPtr protocol;

        private static IntPtr Context
        {
            get
            {
                if (context == IntPtr.Zero && SCardEstablishContext(ScopeSystem, IntPtr.Zero, IntPtr.Zero, out context) != IntPtr.Zero)
                    context = IntPtr.Zero;
                return context;
            }
        }

        /// <summary>Names of the readers; none when the PC/SC service is absent.</summary>
        public static string[] GetReaders()
        {
            try
            {
                IntPtr length = IntPtr.Zero;
                if (Context == IntPtr.Zero || SCardListReaders(context, null, null, ref length) != IntPtr.Zero)
                    return new string[0];
                byte[] readers = new byte[length.ToInt64()];
                if (SCardListReaders(context, null, readers, ref length) != IntPtr.Zero)
                    return new string[0];
                return Encoding.UTF8.GetString(readers).Split(new[] { '\0' }, StringSplitOptions.RemoveEmptyEntries);
            }
            catch (DllNotFoundException)
            {
                return new string[0];
            }
        }

        /// <summary>Connects to the card in the reader; zero when there is none.</summary>
        public static IntPtr Connect(string reader)
        {
            IntPtr card;
            return SCardConnect(Context, reader, ShareShared, ProtocolT0T1, out card, out protocol) == IntPtr.Zero ? card : IntPtr.Zero;
        }

        public static void Disconnect(IntPtr card)
        {
            SCardDisconnect(card, IntPtr.Zero);
        }

        /// <summary>Resets the card and returns its answer to reset.</summary>
        public static byte[] Reset(IntPtr card)
        {
            SCardReconnect(card, ShareShared, ProtocolT0T1, ResetCard, out protocol);
            byte[] atr = new byte[33];
            IntPtr readerLength = IntPtr.Zero, atrLength = new IntPtr(atr.Length), state, active;
            if (SCardStatus(card, null, ref readerLength, out state, out active, atr, ref atrLength) != IntPtr.Zero)
                return new byte[0];
            Array.Resize(ref atr, atrLength.ToInt32());
            return atr;
        }

        /// <summary>Sends an APDU; the response ends with the two status bytes.</summary>
        public static byte[] Transmit(IntPtr card, byte[] apdu)
        {
            byte[] response = new byte[258];
            IntPtr length = new IntPtr(response.Length);
            if (SCardTransmit(card, new[] { protocol, new IntPtr(2 * IntPtr.Size) }, apdu, new IntPtr(apdu.Length), IntPtr.Zero, response, ref length) != IntPtr.Zero)
                return new byte[0];
            Array.Resize(ref response, length.ToInt32());
            return response;
        }
    }
}
