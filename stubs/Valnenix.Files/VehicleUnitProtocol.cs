// Stand-in for the VU download protocol frames of Valnenix.Files (K-line, as in the tachograph standard):
// format 0x80, target 0xEE, source 0xF0, length, service and data, then the byte sum.
using System.Linq;
using Valnenix.System;

namespace Valnenix.Files
{
    /// <summary>Identifiers of the VU's ReadDataByIdentifier service.</summary>
    public enum ReadDataIdentifier : ushort
    {
        CurrentDateTime = 0xF90B,
        VehicleIdentificationNumber = 0xF190,
        VehicleRegistration = 0xF97E,
        RegisteringMemberState = 0xF97D,
        TachographManufacturer = 0xF18A,
        TachographPartNumber = 0xF187,
        TachographSoftwareNumber = 0xF188,
        TachographNextMandatoryDownloadDate = 0xF93C,
        NextCalibrationDate = 0xF922,
        TachographCardSlot1 = 0xF951,
        TachographCardSlot2 = 0xF952,
        DriverIdentificationSlot1 = 0xF953,
        DriverIdentificationSlot2 = 0xF954,
        DriverNameSlot1 = 0xF955,
        DriverNameSlot2 = 0xF956,
        Driver1CardExpiryDate = 0xF957,
        Driver2CardExpiryDate = 0xF958,
        Driver1CardNextMandatoryDownloadDate = 0xF959,
        Driver2CardNextMandatoryDownloadDate = 0xF95A,
        TimeLeftToDownloadCard = 0xF95B,
        TimeLeftToExpiredCard = 0xF95C,
        StoneridgeDDSFormat = 0xFD10
    }

    public static class VehicleUnitProtocol
    {
        private static byte[] Frame(params byte[] data)
        {
            byte[] frame = ByteArray.Concat(new byte[] { 0x80, 0xEE, 0xF0, (byte)data.Length }, data, new byte[1]);
            frame[frame.Length - 1] = (byte)frame.Sum(b => b);
            return frame;
        }

        public static byte[] StartCommunications() { return new byte[] { 0x81, 0xEE, 0xF0, 0x81, 0xE0 }; }
        public static byte[] StartDiagnostic() { return Frame(0x10, 0x81); }
        public static byte[] VerifyBaudRate(byte baudRate) { return Frame(0x87, 0x01, 0x01, baudRate); }
        public static byte[] TransitionBaudRate() { return Frame(0x87, 0x02, 0x03); }
        public static byte[] RequestUpload() { return Frame(0x35, 0x00, 0x00, 0x00, 0x00, 0x00, 0xFF, 0xFF, 0xFF, 0xFF); }
        public static byte[] TransferDataRequest(byte trep, byte[] data) { return Frame(ByteArray.Concat(new byte[] { 0x36, trep }, data)); }
        public static byte[] AcknowledgeSubMessage(byte serviceId, ushort counter) { return Frame(0x83, serviceId, (byte)(counter >> 8), (byte)counter); }
        public static byte[] RequestTransferExit() { return Frame(0x37); }
        public static byte[] StopCommunications() { return Frame(0x82); }
        public static byte[] ReadDataByIdentifier(ReadDataIdentifier identifier) { return Frame(0x22, (byte)((ushort)identifier >> 8), (byte)identifier); }
    }
}
