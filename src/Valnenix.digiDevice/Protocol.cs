using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using ProSys.Cryptography;
using ProSys.Utilities;
using Valnenix.System;
using Valnenix.digiDevice.Files;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Contains methods that create and parse the communication protocol packets.
    /// </summary>
    internal class Protocol
    {
        /// <summary>
        /// Asks an acknowledge to the device.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] AskAcknowledge()
        {
            var instruction = new Instruction(Protocol.Instructions.Acknowledge.Ask);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that acknowledges a succesful command.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] Acknowledge()
        {
            var instruction = new Instruction(Protocol.Instructions.Acknowledge.OK);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that acknowledges a succesful command with a return value.
        /// </summary>
        /// <param name="data">Array of bytes containing the return value.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] Acknowledge(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Acknowledge.OK, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that acknowledges an unsuccesful command because or a checksum fault.
        /// </summary>
        /// <param name="checksum">Checksum that was written wrongly.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] AcknowledgeChecksumFailure(byte checksum)
        {
            var instruction = new Instruction(Protocol.Instructions.Acknowledge.ChecksumFailure, new byte[] { checksum });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that acknowledges an unsuccesful command because of an error.
        /// </summary>
        /// <param name="instruction">Instruction that caused the error.</param>
        /// <param name="errorCode">Error number.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] AcknowledgeError(byte instruction, byte errorCode)
        {
            // A code with no message sends an empty text after the two header bytes.
            return AcknowledgeError(instruction, errorCode, "");
        }

        /// <summary>
        /// Creates a packet that acknowledges an unsuccesful command because of an error.
        /// </summary>
        /// <param name="instruction">Instruction that caused the error.</param>
        /// <param name="error">Error message.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] AcknowledgeError(byte instruction, string error)
        {
            // A message with no code sends 0 as the error code.
            return AcknowledgeError(instruction, 0, error);
        }

        /// <summary>
        /// Creates a packet that acknowledges an unsuccesful command because of an error.
        /// </summary>
        /// <param name="instruction">Instruction that caused the error.</param>
        /// <param name="errorCode">Error number.</param>
        /// <param name="error">Error message.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] AcknowledgeError(byte instruction, byte errorCode, string error)
        {
            var errorMessage = new ByteArray(2);
            errorMessage[0] = instruction;
            errorMessage[1] = errorCode;
            // Limit error length to 250.
            errorMessage.Append(ByteArray.FromIA5String(StringHelper.Left(error, 250)));
            var packet = new Instruction(Protocol.Instructions.Acknowledge.Error, errorMessage.ToBytes());
            return packet.ToBytes();
        }

        /// <summary>
        /// Creates a packet that acknowledges a failure in processing a command.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] AcknowledgeFailure()
        {
            var instruction = new Instruction(Protocol.Instructions.Acknowledge.Failure);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that says hello to the device.
        /// </summary>
        /// <returns>The packet that can be written to the device.</returns>
        public static byte[] Hello()
        {
            var instruction = new Instruction(Protocol.Instructions.Device.Hello);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that authenticates the device.
        /// </summary>
        /// <param name="data">Array of bytes containing data.</param>
        /// <returns>The packet that can be written to the device.</returns>
        public static byte[] Authenticate(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Device.Authenticate, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads a section in the device's configuration file.
        /// </summary>
        /// <param name="section">Section number.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] ConfigRead(byte section)
        {
            var instruction = new Instruction(Protocol.Instructions.Config.Read, new byte[] { section });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads an indexed section in the device's configuration file.
        /// </summary>
        /// <param name="section">Section number.</param>
        /// <param name="index">Index of item.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] ConfigRead(byte section, byte index)
        {
            var instruction = new Instruction(Protocol.Instructions.Config.Read, new byte[] { section, index });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes to a section in the device's configuration file.
        /// </summary>
        /// <param name="section">Section number.</param>
        /// <param name="data">Configuration data.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] ConfigWrite(byte section, byte[] data)
        {
            byte[] configData = new byte[data.Length + 1];
            configData[0] = section;
            Array.Copy(data, 0, configData, 1, data.Length);

            var instruction = new Instruction(Protocol.Instructions.Config.Write, configData);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes to a section in the device's configuration file.
        /// </summary>
        /// <param name="sessionId">Id of session to be written in the checksum.</param>
        /// <param name="section">Section number.</param>
        /// <param name="data">Configuration data.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] ConfigWrite(int sessionId, byte section, byte[] data)
        {
            // Copy id to checksum.
            byte[] configData = new byte[data.Length + 1 + 9];
            // The buffer is sized for section + data + 9 trailing bytes. Those 9 bytes are still
            // zero when the checksum is taken on the next lines, so the checksum covers only the
            // section and the data.
            configData[0] = section;
            Array.Copy(data, 0, configData, 1, data.Length);
            var checksum = Protocol.Packet.GetChecksum(configData);
            // The session id is shifted left by 8 so the low byte can carry the checksum. For
            // example, session 3 with checksum 0x22 gives 0x322. Session ids above 0x7FFFFF
            // overflow the int and wrap. Only the first 9 characters of the encrypted text are
            // copied, and Array.Copy throws if that text is shorter than 9 characters.
            Array.Copy(ByteArray.FromIA5String(Numeric.Encrypt((sessionId << 8) + checksum)), 0, configData, data.Length + 1, 9);
            var instruction = new Instruction(Protocol.Instructions.Config.Write, configData);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes to an indexed section in the device's configuration file.
        /// </summary>
        /// <param name="section">Section number.</param>
        /// <param name="index">Index of item.</param>
        /// <param name="data">Configuration data.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] ConfigWrite(byte section, byte index, byte[] data)
        {
            byte[] configData = new byte[data.Length + 2];
            configData[0] = section;
            configData[1] = index;
            Array.Copy(data, 0, configData, 2, data.Length);

            var instruction = new Instruction(Protocol.Instructions.Config.Write, configData);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes to an indexed section in the device's configuration file.
        /// </summary>
        /// <param name="sessionId">Id of session to be written in the checksum.</param>
        /// <param name="section">Section number.</param>
        /// <param name="index">Index of item.</param>
        /// <param name="data">Configuration data.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] ConfigWrite(int sessionId, byte section, byte index, byte[] data)
        {
            // Copy id to checksum.
            byte[] configData = new byte[data.Length + 2 + 9];
            configData[0] = section;
            configData[1] = index;
            Array.Copy(data, 0, configData, 2, data.Length);
            // The checksum is taken before the 9 trailing bytes are filled, while they are still
            // zero. It therefore covers only the section, the index and the data.
            var checksum = Protocol.Packet.GetChecksum(configData);
            // This is the same session encoding as the non-indexed overload. It is shifted by one
            // byte because the index sits at offset 1.
            Array.Copy(ByteArray.FromIA5String(Numeric.Encrypt((sessionId << 8) + checksum)), 0, configData, data.Length + 2, 9);
            var instruction = new Instruction(Protocol.Instructions.Config.Write, configData);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that disables a feature in the device.
        /// </summary>
        /// <param name="index">Index of item.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] FeatureDisable(byte index)
        {
            // A feature is disabled by sending the enable instruction with a key of nine zero
            // bytes after the index. This gives 10 data bytes in total.
            var instruction = new Instruction(Protocol.Instructions.Config.FeatureEnable, new byte[] { index, 0, 0, 0, 0, 0, 0, 0, 0, 0 });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that enables a feature in the device.
        /// </summary>
        /// <param name="index">Index of item.</param>
        /// <param name="unlockKey">Unlock key to be sent in the instruction received from server.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] FeatureEnable(byte index, byte[] unlockKey)
        {
            // The payload is the feature index followed by the key exactly as received. Its length
            // is not checked here.
            var instruction = new Instruction(Protocol.Instructions.Config.FeatureEnable, ByteArray.Concat(new byte[] { index }, unlockKey));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes the firmware.
        /// </summary>
        /// <param name="data">Firmware data.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] WriteFirmware(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Config.WriteFirmware, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that sets a message in the display.
        /// </summary>
        /// <param name="x1">Top left coordinate.</param>
        /// <param name="y1">Top left coordinate.</param>
        /// <param name="x2">Bottom right coordinate.</param>
        /// <param name="y2">Bottom right coordinate.</param>
        /// <param name="text">Text message.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] Message(byte x1, byte y1, byte x2, byte y2, string text)
        {
            var textBytes = ByteArray.FromIA5String(text);
            // The fifth header byte is always zero. The footer adds one more zero byte after the
            // text, so the text arrives zero-terminated.
            var header = new byte[] { x1, y1, x2, y2, 0 };
            var footer = new byte[1];
            var instruction = new Instruction(Protocol.Instructions.Device.Message, ByteArray.Concat(header, textBytes, footer));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that shows a popup message in the display. Text user will see depends on codepage id.
        /// </summary>
        /// <param name="codepage">Codepage id.</param>
        /// <param name="text">Text to be shown.</param>
        /// <returns>A packet that will display a popup with user message.</returns>
        public static byte[] ShowPopup(int codepage, string text)
        {
            var popupText = TachographEncoding.GetEncoding(codepage);
            // Only the low byte of the codepage id is sent. The same id also chooses the encoding
            // used for the text, so the two always agree.
            var instruction = new Instruction(Protocol.Instructions.Device.Popup, ByteArray.Concat(new byte[] { (byte)codepage }, popupText.GetBytes(text)));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes UTC date to the device.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] UTCDate()
        {
            var instruction = new Instruction(Protocol.Instructions.Device.UTCDate);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet the writes UTC date to the device.
        /// </summary>
        /// <param name="date"><see cref="Valnenix.System.TimeReal"/> instance.</param>
        /// <returns>A packet that can be written to device.</returns>
        public static byte[] UTCDate(TimeReal date)
        {
            var instruction = new Instruction(Protocol.Instructions.Device.UTCDate, ByteArray.FromTimeReal(date));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that queries the device's battery level.
        /// </summary>
        /// <returns>A packet that can be written to a device.</returns>
        public static byte[] BatteryLevel()
        {
            var instruction = new Instruction(Protocol.Instructions.Device.BatteryLevel);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that backups the device configuration file.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] Backup()
        {
            var instruction = new Instruction(Protocol.Instructions.Config.BackupFirmware);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that restores the device configuration file.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] Restore()
        {
            var instruction = new Instruction(Protocol.Instructions.Config.RestoreFirmware);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that restores the device configuration file.
        /// </summary>
        /// <param name="fileID">Id of the file used to restore the definitive configuration file.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] Restore(byte fileID)
        {
            var instruction = new Instruction(Protocol.Instructions.Config.RestoreFirmware, new byte[] { fileID });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that deletes all files in original file mode.
        /// </summary>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalDeleteAllFiles()
        {
            // This is a fixed three-byte payload that always goes with DeleteAll. The SD variant
            // sends the same bytes.
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.DeleteAll, new byte[] { 0x59, 0x45, 0x53 });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that deletes a file in original file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalDeleteFile(byte fileID)
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.Delete, new byte[] { fileID });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads the original file directory.
        /// </summary>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFileDirectory()
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.Directory);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that gets the file info in original file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFileInfo(byte fileID)
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.Info, new byte[] { fileID });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that sets the file status in original file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <param name="status"><see cref="Valnenix.digiDevice.Files.Status"/> value.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFileStatus(byte fileID, Status status)
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.Status, new byte[] { fileID, (byte)status });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that gets the number of blocks used by the file in original file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFileBlocks(byte fileID)
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.BlocksUsed, new byte[] { fileID });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that creates a file in original file mode.
        /// </summary>
        /// <param name="type"><see cref="Valnenix.digiDevice.Files.Types"/> value.</param>
        /// <param name="length">Unsigned8 value.</param>
        /// <param name="name">Name bytes.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFileCreate(Types type, int length, byte[] name)
        {
            byte flags;
            // File types 1 to 3 get flags 0x10, and every other type gets 0x30. The length follows
            // as a 24-bit value and then the name bytes.
            if ((int)type >= 1 && (int)type <= 3)
            {
                flags = 0x10;
            }
            else
            {
                flags = 0x30;
            }

            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.Create, ByteArray.Concat(new byte[] { flags }, ByteArray.FromUInt24((uint)length), name));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads a file in original file mode.
        /// </summary>
        /// <param name="block">Block index.</param>
        /// <param name="page">Page index.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFileRead(byte block, byte page)
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.Read, new byte[] { block, page });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes a file in original file mode.
        /// </summary>
        /// <param name="block">Block index.</param>
        /// <param name="page">Page index.</param>
        /// <param name="data">Data bytes.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFileWrite(byte block, byte page, byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.Write, ByteArray.Concat(new byte[] { block, page }, data));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that sets the file type in original file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <param name="type"><see cref="Valnenix.digiDevice.Files.Types"/> value.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFileType(byte fileID, Types type)
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.Type, new byte[] { fileID, (byte)type });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that gets the free blocks in original file mode.
        /// </summary>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] OriginalFreeBlocks()
        {
            var instruction = new Instruction(Protocol.Instructions.OriginalFileSystem.FreeBlocks);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that deletes all files in SD file mode.
        /// </summary>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] SDDeleteAllFiles()
        {
            // These are the same fixed three bytes as the original-mode DeleteAll.
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.DeleteAll, new byte[] { 0x59, 0x45, 0x53 });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that deletes a file in SD file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] SDDeleteFile(ushort fileID)
        {
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.Delete, ByteArray.FromUInt16(fileID));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that sets the file archived in SD file mode.
        /// </summary>
        /// <param name="fileID">File identifier</param>
        /// <param name="archived">Archived value</param>
        /// <returns>A packet that can be written to the device</returns>
        public static byte[] SDFileArchived(ushort fileID, Bit archived)
        {
            // The packet carries the file id followed by one byte holding the Bit value.
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.Status, ByteArray.Concat(ByteArray.FromUInt16(fileID), new byte[] { (byte)archived }));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that gets the free blocks in SD file mode.
        /// </summary>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] SDFreeBlocks()
        {
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.FreeBlocks);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads the SD file directory.
        /// </summary>
        /// <param name="index">Index of the first file in the directory to read.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] SDFileDirectory(ushort index)
        {
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.Directory, ByteArray.FromUInt16(index));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads the list of unarchived files from index.
        /// </summary>
        /// <param name="index">Index in the list of files to read</param>
        /// <returns>A packet that can be written to the device</returns>
        public static byte[] SDUnarchivedFiles(ushort index)
        {
            // This uses the same Directory instruction as SDFileDirectory. The extra trailing byte
            // 1 is the only thing that selects the unarchived list.
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.Directory, ByteArray.Concat(ByteArray.FromUInt16(index), new byte[] { 1 }));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that creates a file in SD file mode.
        /// </summary>
        /// <param name="length">Unsigned24 value.</param>
        /// <param name="name"><see cref="Valnenix.System.ByteArray"/> with the file name.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] SDFileCreate(int length, byte[] name)
        {
            // The leading zero byte takes the flags position that OriginalFileCreate fills, so the
            // SD create packet is always sent with flags 0.
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.Create, ByteArray.Concat(new byte[1], ByteArray.FromUInt24((uint)length), name));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads a file in SD file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <param name="page">Page index.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] SDFileRead(ushort fileID, ushort page)
        {
            // Both the file id and the page are 16-bit here, while the original mode uses 8-bit
            // block and page values.
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.Read, ByteArray.Concat(ByteArray.FromUInt16(fileID), ByteArray.FromUInt16(page)));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes a file in SD file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <param name="page">Page index.</param>
        /// <param name="data">Data bytes.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] SDFileWrite(ushort fileID, ushort page, byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.Write, ByteArray.Concat(ByteArray.FromUInt16(fileID), ByteArray.FromUInt16(page), data));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that sets the file type in SD file mode.
        /// </summary>
        /// <param name="fileID">File identifier.</param>
        /// <param name="type"><see cref="Valnenix.digiDevice.Files.Types"/> value.</param>
        /// <returns>A packet that can be written to the device.</returns>
        public static byte[] SDFileType(ushort fileID, Types type)
        {
            var instruction = new Instruction(Protocol.Instructions.SDFileSystem.Type, ByteArray.Concat(ByteArray.FromUInt16(fileID), new byte[] { (byte)type }));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads a range of memory from the device's EEPROM.
        /// </summary>
        /// <param name="address">24-bit address of the first byte to be read.</param>
        /// <param name="length">Number of bytes to be read.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] EEPROMRead(uint address, ushort length)
        {
            // The address is sent in three bytes, followed by a two-byte length, so the data is 5
            // bytes.
            var instruction = new Instruction(Protocol.Instructions.EEPROM.Read, ByteArray.Concat(ByteArray.FromUInt24(address), ByteArray.FromUInt16(length)));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes a range of memory to the device's EEPROM.
        /// </summary>
        /// <param name="address">24-bit address of the first byte to be write.</param>
        /// <param name="data">Data that will be write.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] EEPROMWrite(uint address, byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.EEPROM.Write, ByteArray.Concat(ByteArray.FromUInt24(address), data));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes a range of memory to the device's EEPROM.
        /// </summary>
        /// <param name="data">Data that will be write.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] EEPROMWrite(byte[] data)
        {
            // The caller supplies the full payload, including any address bytes. Nothing is
            // prepended.
            var instruction = new Instruction(Protocol.Instructions.EEPROM.Write, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that clears the device EEPROM back to the factory settings.
        /// </summary>
        /// <returns>A packet that can be written to a device.</returns>
        public static byte[] FactoryReset()
        {
            var instruction = new Instruction(Protocol.Instructions.EEPROM.FactoryReset);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that sends a command to an I2C device.
        /// </summary>
        /// <param name="address">7-bit device address. Device starts a write operation if bit 0 is clear; or a read operation if bit 0 is set.</param>
        /// <param name="readLength">If device starts a read operation, this indicates the length of the first message to be read.</param>
        /// <param name="payload">Payload to be send after the start of an I2C write operation.</param>
        /// <returns>A packet that can be written to a device.</returns>
        public static byte[] I2CCommand(byte address, byte readLength, byte[] payload)
        {
            // The payload length is cast to a byte, so payloads over 255 bytes report a wrapped
            // length. The data order is address, payload length, read length, then the payload.
            var instruction = new Instruction(Protocol.Instructions.I2C.Command, ByteArray.Concat(new byte[] { address, (byte)payload.Length, readLength }, payload));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that configures the communication port.
        /// </summary>
        /// <param name="data">Array of <see cref="System.Byte"/> with the port values.</param>
        /// <returns>The packet that can be written to the device.</returns>
        public static byte[] ConfigurePort(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Config.ConfigurePort, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that leaves the command mode.
        /// </summary>
        /// <param name="data">Array of bytes with the user authentication.</param>
        /// <returns>The packet that can be written to the device.</returns>
        public static byte[] ExitCommandMode(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Device.ExitCommandMode, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that changes the baud rate of the device's serial port.
        /// </summary>
        /// <param name="baudRate">Baud rate to be set in device.</param>
        /// <returns>The packet that can be writen to a device.</returns>
        public static byte[] ChangeBaudRate(ushort baudRate)
        {
            var instruction = new Instruction(Protocol.Instructions.Device.BaudChange, ByteArray.FromUInt16(baudRate));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that gets the specified type of device status value.
        /// </summary>
        /// <param name="index">Index to type of state to return. 0x00 for ModemStatus; 0x01 for NetworkStatus; 0x02 for WifiStatus</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] CurrentStatus(byte index)
        {
            var instruction = new Instruction(Protocol.Instructions.Device.CurrentStatus, new byte[] { index });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that starts the corporate definition.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] BeginConfiguration()
        {
            var instruction = new Instruction(Protocol.Instructions.Device.BeginConfiguration);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that ends the corporate definition.
        /// </summary>
        /// <returns>The packet tha can be written to a device.</returns>
        public static byte[] EndConfiguration()
        {
            var instruction = new Instruction(Protocol.Instructions.Device.EndConfiguration);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reboots the device.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] Reboot()
        {
            var instruction = new Instruction(Protocol.Instructions.Device.Reboot);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that gets the firmware version from device.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] FirmwareVersion()
        {
            var instruction = new Instruction(Protocol.Instructions.Device.FirmwareVersion);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that gets the device's supported languages.
        /// </summary>
        /// <param name="index">Index of require language.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] Languages(byte index)
        {
            var instruction = new Instruction(Protocol.Instructions.Config.Languages, new byte[] { index });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads a block from the device's download log in original file mode.
        /// </summary>
        /// <param name="block">The index of the first block to be read.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] OriginalDownloadLogDirectory(byte block)
        {
            // Original mode sends a one-byte block index. The SD overload sends two bytes with the
            // same instruction.
            var instruction = new Instruction(Protocol.Instructions.DownloadLog.Read, new byte[] { block });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads a block from the device's download log in SD file mode.
        /// </summary>
        /// <param name="block">The index of the first block to be read.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] SDDownloadLogDirectory(ushort block)
        {
            // The same Read instruction is used by both modes. Only the width of the block index
            // differs: one byte here in SD mode would be wrong, and two bytes in original mode
            // would be wrong too.
            var instruction = new Instruction(Protocol.Instructions.DownloadLog.Read, ByteArray.FromUInt16(block));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that clears the device's download log.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] DownloadLogClear()
        {
            var instruction = new Instruction(Protocol.Instructions.DownloadLog.Clear);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that requests the number of stored downloads.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] LastDownloadsCount()
        {
            var instruction = new Instruction(Protocol.Instructions.LastDownloads.Count);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads a download record from the Last Downloads list.
        /// </summary>
        /// <param name="index">The index of the record to be read.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] LastDownloadsRead(ushort index)
        {
            var instruction = new Instruction(Protocol.Instructions.LastDownloads.Read, ByteArray.FromUInt16(index));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes a new download record in the Last Downloads list.
        /// </summary>
        /// <param name="registration">The registration of the vehicle that the downloaded data belonged to.</param>
        /// <param name="downloadDate">The date and time of the download.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] LastDownloadsAdd(string registration, TimeReal downloadDate)
        {
            // The 18 bytes hold the registration from offset 0, leaving 14 bytes for it, and the
            // date from offset 14. Unused bytes stay zero. The registration is encoded in
            // ISO-8859-1, one byte per character.
            var data = new ByteArray(18);
            var encoding = Encoding.GetEncoding("iso-8859-1");
            data.SetRange(0, encoding.GetBytes(registration));
            data.SetRange(14, ByteArray.FromTimeReal(downloadDate));
            var instruction = new Instruction(Protocol.Instructions.LastDownloads.Add, data.ToBytes());
            return instruction.ToBytes();
        }

        /// <summary>
        /// Clears the Last Downloads list.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] LastDownloadsClear()
        {
            var instruction = new Instruction(Protocol.Instructions.LastDownloads.Clear);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that lists the Wi-Fi networks the TED can see.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] WiFiScan()
        {
            var instruction = new Instruction(Protocol.Instructions.Device.WiFiScan);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that sets the timeout for respond to card requests.
        /// </summary>
        /// <param name="timeout">Respond timeout in tenths of seconds.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] CardRequestTimeout(ushort timeout)
        {
            // The value is in tenths of a second. For example, 25 means 2.5 s, and the largest
            // value, 65535, is about 109 minutes.
            var instruction = new Instruction(Protocol.Instructions.Card.RequestTimeout, ByteArray.FromUInt16(timeout));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that send the device a smart card reset.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] CardReset()
        {
            var instruction = new Instruction(Protocol.Instructions.Card.Reset);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that send the device a command.
        /// </summary>
        /// <param name="data">Smart card command.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] CardCommand(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Card.Command, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that send the device a is card inserted command.
        /// </summary>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] IsCardInserted()
        {
            var instruction = new Instruction(Protocol.Instructions.Card.IsCardInserted);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that turns on / off the built-in light of the TED device.
        /// </summary>
        /// <param name="color">Light value.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] LEDColor(LEDColor color)
        {
            // The enum value is sent as a single byte, so only its low eight bits reach the
            // device.
            var instruction = new Instruction(Protocol.Instructions.Card.LEDColor, new byte[] { (byte)color });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that send the device a command to do a self test with the indicated internal devices.
        /// </summary>
        /// <param name="test">Internal device/es. Value/es must be one/s from <see cref="Valnenix.digiDevice.SelfTest"/>.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] SelfTest(SelfTest test)
        {
            // The flags are combined into one byte, so only values up to 0xFF are sent.
            var instruction = new Instruction(Protocol.Instructions.Device.SelfTest, new byte[] { (byte)test });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that send the device a command related to diagnostic.
        /// </summary>
        /// <param name="command">Command to be sent. For Internal Instruction 0xC1 (Logs) possible values:
        /// 0 - get log package count
        /// 1 to N - get log packages</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] DiagnosticCommand(byte command)
        {
            var instruction = new Instruction(Protocol.Instructions.Device.Diagnostics, new byte[] { command });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that reads a page from the device's licence file.
        /// </summary>
        /// <param name="block">The index of the block to be read.</param>
        /// <param name="page">The index of the page to be read.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] LicenceReadPage(byte block, byte page)
        {
            var instruction = new Instruction(Protocol.Instructions.Licence.Read, new byte[] { block, page });
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that writes a page into the device's licence file.
        /// </summary>
        /// <param name="block">The index of the block to be wrote.</param>
        /// <param name="page">The index of the page to be wrote.</param>
        /// <param name="data">The data to be wrote.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] LicenceWritePage(byte block, byte page, byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Licence.Write, ByteArray.Concat(new byte[] { block, page }, data));
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that gets the signed serial number of the device.
        /// </summary>
        /// <param name="data">Validation data.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] GetSignedSerialNumber(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Licence.GetSignedSerialNumber, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that sets the signed serial number in the device.
        /// </summary>
        /// <param name="data">Validation data.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] SetSignedSerialNumber(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Licence.SetSignedSerialNumber, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Creates a packet that uploads the private key to the device.
        /// </summary>
        /// <param name="data">Key data.</param>
        /// <returns>The packet that can be written to a device.</returns>
        public static byte[] UploadPrivateKey(byte[] data)
        {
            var instruction = new Instruction(Protocol.Instructions.Licence.UploadKey, data);
            return instruction.ToBytes();
        }

        /// <summary>
        /// Instruction packet.
        /// </summary>
        private sealed class Instruction
        {
            private byte[] instruction;

            /// <summary>
            /// Creates a new <see cref="Valnenix.digiDevice.Protocol.Instruction"/> instance.
            /// </summary>
            /// <param name="command">Instruction's command number.</param>
            public Instruction(byte command)
            {
                // A command without data is always five bytes: header, command, a zero two-byte
                // length and the checksum. For Hello (0xD3) the checksum is (0x55 + 0xD3) % 256 =
                // 0x28.
                instruction = new byte[] { Protocol.Packet.Header, command, 0, 0, 0 };
                instruction[instruction.Length - 1] = Protocol.Packet.GetChecksum(instruction);
            }

            /// <summary>
            /// Creates a new <see cref="Valnenix.digiDevice.Protocol.Instruction"/> instance.
            /// </summary>
            /// <param name="command">Instruction's command number.</param>
            /// <param name="data">Instruction's data.</param>
            public Instruction(byte command, byte[] data)
            {
                // The data length goes into two bytes, so the cast to ushort wraps any payload
                // longer than 65535 bytes. The layout is header at 0, instruction at 1, length at
                // 2 and 3, data from 4, and one checksum byte at the end. The total size is
                // data.Length + 5. For example, a one-byte ConfigRead payload gives a 6-byte
                // packet.
                byte[] length = ByteArray.FromUInt16((ushort)data.Length);
                instruction = new byte[data.Length + Protocol.PacketBytePosition.Data + sizeof(byte)];
                instruction[Protocol.PacketBytePosition.Header] = Protocol.Packet.Header;
                instruction[Protocol.PacketBytePosition.Instruction] = command;
                length.CopyTo(instruction, Protocol.PacketBytePosition.Length);
                data.CopyTo(instruction, Protocol.PacketBytePosition.Data);
                // The checksum is computed last, over every earlier byte, while the final slot is
                // still zero. A zero byte adds nothing to the sum, so the result equals the sum of
                // header, instruction, length and data. Any byte changed after this line breaks
                // CheckChecksum on the receiving side.
                instruction[instruction.Length - 1] = Protocol.Packet.GetChecksum(instruction);
            }

            /// <summary>
            /// Converts the packet to an array of bytes.
            /// </summary>
            /// <returns>Array of <see cref="System.Byte"/>.</returns>
            public byte[] ToBytes()
            {
                return instruction;
            }
        }

        /// <summary>
        /// This holds the framing rules shared by every packet: the fixed start byte and the 8-bit
        /// additive checksum.
        /// </summary>
        internal static class Packet
        {
            /// <summary>
            /// Byte value of 'U' character that starts every packet.
            /// </summary>
            public const byte Header = 0x55;

            /// <summary>
            /// Calculates the checksum of a byte array.
            /// </summary>
            /// <param name="buffer">Array of bytes.</param>
            /// <returns>Checksum.</returns>
            public static byte GetChecksum(byte[] buffer)
            {
                int sum = 0;
                // Taking the modulo on each step keeps the sum inside 0..255, so the cast below
                // never loses information. An empty buffer gives 0. For example, 0x55, 0xCA, 0x00,
                // 0x01, 0x02 sums to 0x122, which gives 0x22.
                foreach (var number in buffer) { sum = (sum + number) % 256; }
                return (byte)sum;
            }

            /// <summary>
            /// Checks the checksum in the packet.
            /// </summary>
            /// <param name="packet">Array of bytes with packet.</param>
            public static bool CheckChecksum(byte[] packet)
            {
                // The packet must hold at least one byte, the trailing checksum. An empty array
                // makes the length -1 here, and the allocation throws.
                byte[] body = new byte[packet.Length - 1];
                Array.Copy(packet, body, packet.Length - 1);
                // The last byte is compared with the byte sum of everything before it. This
                // mirrors how Instruction fills its final slot.
                return packet[packet.Length - 1] == GetChecksum(body);
            }
        }

        /// <summary>
        /// These are section numbers for the first byte of ConfigRead and ConfigWrite.
        /// </summary>
        internal static class ConfigSections
        {
            public const byte DeviceIdentity = 0x01;
            public const byte DeviceConfiguration = 0x02;
            public const byte DeviceStatus = 0x03;
            public const byte DeviceLanguages = 0x05;
            public const byte LanguagesVersion = 0x06;
            public const byte VULatest = 0x10;
            public const byte VUAll = 0x11;
            public const byte VUCustom = 0x12;
            public const byte VUSpecial = 0x13;
            public const byte VUDownloadDateRange = 0x14;
            public const byte FileForwarding = 0x20;
            public const byte FileForwardingParamValues = 0x21;
            public const byte ServerConfiguration = 0x40;
            public const byte LANConnection = 0x41;
            public const byte Modem = 0x42;
            public const byte MobileNetworks = 0x43;
            public const byte ProxyServer = 0x4F;
            public const byte Wifi = 0x50;
            public const byte WiFiAccessPoint = 0x51;
            public const byte MobileNetworkInfo = 0x70;
            public const byte SIMNumber = 0x76;
            public const byte IMEINumber = 0x77;
            public const byte CompanyCardIdentification = 0x7C;
            public const byte CustomerIdentification = 0xFE;
            public const byte FactoryReset = 0xFF;
        }

        internal static class DiagnosticCommands
        {
            public const byte ResetLog = 0xD7;
        }

        /// <summary>
        /// These sections take an item index after the section number, so use the two-byte
        /// ConfigRead and ConfigWrite overloads with them.
        /// </summary>
        internal static class IndexedSections
        {
            /// <summary>
            /// Local Wi-Fi network connection section configuration section number.
            /// </summary>
            public const byte WiFi = 0x74;

            /// <summary>
            /// Local area network (LAN) connection section configuration section number.
            /// </summary>
            public const byte LAN = 0x72;

            /// <summary>
            /// Server configuration section configuration section number.
            /// </summary>
            public const byte Server = 0x71;

            /// <summary>
            /// Proxy configuration section section number.
            /// </summary>
            public const byte Proxy = 0x73;
        }

        /// <summary>
        /// These are the instruction byte values placed at offset 1 of every packet. Several values
        /// are shared between groups, for example 0xFA for Licence.Read and
        /// OriginalFileSystem.Read. The meaning therefore depends on the session state, not on the
        /// byte alone.
        /// </summary>
        internal static class Instructions
        {
            public static class Acknowledge
            {
                /// <summary>
                /// Command acknowledged.
                /// </summary>
                public const byte OK = 160;
                /// <summary>
                /// Ask an acknowledge.
                /// </summary>
                public const byte Ask = 170;
                /// <summary>
                /// Battery too low to apply command.
                /// </summary>
                public const byte BatteryLow = 171;
                /// <summary>
                /// Checksum failure.
                /// </summary>
                public const byte ChecksumFailure = 172;
                /// <summary>
                /// Error.
                /// </summary>
                public const byte Error = 174;
                /// <summary>
                /// General command fail.
                /// </summary>
                public const byte Failure = 175;
            }

            public static class Card
            {
                /// <summary>
                /// Reset smart card.
                /// </summary>
                public const byte Reset = 0x40;
                /// <summary>
                /// Set timeout for card request.
                /// </summary>
                public const byte RequestTimeout = 0x4A;
                /// <summary>
                /// Send command to smart card.
                /// </summary>
                public const byte Command = 0x4C;
                /// <summary>
                /// Check if card is inserted.
                /// </summary>
                public const byte IsCardInserted = 0x47;
                /// <summary>
                /// LED light on/off for device.
                /// </summary>
                public const byte LEDColor = 0x49;
            }

            public static class Config
            {
                /// <summary>
                /// Command mode: Configures the serial port.
                /// </summary>
                public const byte ConfigurePort = 0xC9;
                /// <summary>
                /// Command mode: Read EEPROM configuration file.
                /// </summary>
                public const byte Read = 0xCA;
                /// <summary>
                /// Command mode: Write EEPROM configuration file.
                /// </summary>
                public const byte Write = 0xCC;
                /// <summary>
                /// Command mode: Backup configuration file.
                /// </summary>
                public const byte BackupFirmware = 0xCB;

                /// <summary>
                /// Command mode: Write firmware .MAC file.
                /// </summary>
                public const byte WriteFirmware = 0xCD;

                /// <summary>
                /// Command mode: Enable a feature on the device.
                /// </summary>
                public const byte FeatureEnable = 0xCE;
                /// <summary>
                /// Command mode: Restore configuration file.
                /// </summary>
                public const byte RestoreFirmware = 0xCF;
                /// <summary>
                /// Command mode: Read list of supported languages.
                /// </summary>
                public const byte Languages = 0xC1;
            }

            /// <summary>
            /// WiFiScan and SelfTest share 0x52, and Hi and Diagnostics share 0xD1. Date and
            /// UTCDate share 0xDA. The builder method that is called decides which payload follows.
            /// </summary>
            public static class Device
            {
                /// <summary>
                /// Command mode: Begin configuration session.
                /// </summary>
                public const byte BeginConfiguration = 0x50;
                /// <summary>
                /// Command mode: End configuration session.
                /// </summary>
                public const byte EndConfiguration = 0x51;
                /// <summary>
                /// Scan the Wi-Fi networks visible from the TED.
                /// </summary>
                public const byte WiFiScan = 0x52;
                /// <summary>
                /// Self test command mode.
                /// </summary>
                public const byte SelfTest = 0x52;
                /// <summary>
                /// Get status.
                /// </summary>
                public const byte CurrentStatus = 0x5C;
                /// <summary>
                /// Command mode: Read the firmware version.
                /// </summary>
                public const byte FirmwareVersion = 0xD0;
                /// <summary>
                /// Diagnostic mode.
                /// </summary>
                public const byte Hi = 0xD1;
                /// <summary>
                /// Command mode: Send "Hello" to device.
                /// </summary>
                public const byte Hello = 0xD3;
                /// <summary>
                /// Command mode: Authenticate device.
                /// </summary>
                public const byte Authenticate = 0xD4;
                /// <summary>
                /// Diagnostic mode: logging commands.
                /// </summary>
                public const byte Diagnostics = 0xD1;
                /// <summary>
                /// Command mode: Restart the device.
                /// </summary>
                public const byte Reboot = 0xD5;
                /// <summary>
                /// Command mode: Write UTC date to the device.
                /// </summary>
                public const byte Date = 0xDA;
                /// <summary>
                /// Command mode: Set message in the display.
                /// </summary>
                public const byte Message = 0xDC;
                /// <summary>
                /// Command mode: Exit command mode, passing in the user authentication in order to verify the user.
                /// </summary>
                public const byte ExitCommandMode = 0xDE;
                /// <summary>
                /// Command mode: Change the baud rate of the device's serial port.
                /// </summary>
                public const byte BaudChange = 0xBC;
                /// <summary>
                /// Command mode: Read the battery level.
                /// </summary>
                public const byte BatteryLevel = 0xBA;
                /// <summary>
                /// Command mode: Write UTC date to the device.
                /// </summary>
                public const byte UTCDate = 0xDA;
                /// <summary>
                /// Command mode: Show a popup dialog for user messages.
                /// </summary>
                public const byte Popup = 0xDF;
            }

            public static class DownloadLog
            {
                /// <summary>
                /// Command mode: Read/Write download log.
                /// </summary>
                public const byte Read = 0x7A;
                /// <summary>
                /// Command mode: Clear device download log file.
                /// </summary>
                public const byte Clear = 0x7C;
            }

            public static class EEPROM
            {
                /// <summary>
                /// Command mode: Read the device's EEPROM.
                /// </summary>
                public const byte Read = 0xEA;
                /// <summary>
                /// Command mode: Write the device's EEPROM.
                /// </summary>
                public const byte Write = 0xEC;
                /// <summary>
                /// Command mode: Restore the factory firmware configuration.
                /// </summary>
                public const byte FactoryReset = 0xEF;
            }

            /// <summary>
            /// These are bit masks: Task = 1, SplitFile = 8, Acknowledge = 2|8 = 10, and Device =
            /// 1|4|8 = 13.
            /// </summary>
            public static class Groups
            {
                /// <summary>
                /// Group of instructions to ask an acknowledge.
                /// </summary>
                public const byte Task = 1 << 0;
                /// <summary>
                /// Group of instructions to manage split files.
                /// </summary>
                public const byte SplitFile = 1 << 3;
                /// <summary>
                /// Group of instructions to acknowledge.
                /// </summary>
                public const byte Acknowledge = 1 << 1 | 1 << 3;
                /// <summary>
                /// Group of instructions to manage a device.
                /// </summary>
                public const byte Device = 1 << 0 | 1 << 2 | 1 << 3;
            }

            public static class I2C
            {
                /// <summary>
                /// Sends a command to an I2C device.
                /// </summary>
                public const byte Command = 0xE2;
            }

            public static class LastDownloads
            {
                /// <summary>
                /// Clears the Last Downloads list
                /// </summary>
                public const byte Clear = 0x70;
                /// <summary>
                /// Reads the number of downloads in the Last Downloads list.
                /// </summary>
                public const byte Count = 0x71;
                /// <summary>
                /// Reads a download record from the Last Downloads list.
                /// </summary>
                public const byte Read = 0x72;
                /// <summary>
                /// Adds a new download record to the Last Downloads list.
                /// </summary>
                public const byte Add = 0x73;
            }

            public static class Licence
            {
                /// <summary>
                /// Sets the signed serial number in the device.
                /// </summary>
                public const byte SetSignedSerialNumber = 0xE5;
                /// <summary>
                /// Gets the signed serial number of the device.
                /// </summary>
                public const byte GetSignedSerialNumber = 0xE6;
                /// <summary>
                /// Uploads the private key to the device.
                /// </summary>
                public const byte UploadKey = 0xE7;
                /// <summary>
                /// Reads a page from the device's licence file.
                /// </summary>
                public const byte Read = 0xFA;
                /// <summary>
                /// Writes a page into the device's licence file.
                /// </summary>
                public const byte Write = 0xFD;
            }

            public static class OriginalFileSystem
            {
                /// <summary>
                /// Creates a file in original file mode.
                /// </summary>
                public const byte Create = 0xFC;
                /// <summary>
                /// Reads a file in original file mode.
                /// </summary>
                public const byte Read = 0xFA;
                /// <summary>
                /// Writes a file in original file mode.
                /// </summary>
                public const byte Write = 0xFD;
                /// <summary>
                /// Deletes all files in original file mode.
                /// </summary>
                public const byte DeleteAll = 0xF0;
                /// <summary>
                /// Deletes a file in original file mode.
                /// </summary>
                public const byte Delete = 0xF1;
                /// <summary>
                /// Gets the free blocks in original file mode.
                /// </summary>
                public const byte FreeBlocks = 0xF2;
                /// <summary>
                /// Gets the number of blocks used by a file in original file mode.
                /// </summary>
                public const byte BlocksUsed = 0xFB;
                /// <summary>
                /// Gets the file info in original file mode.
                /// </summary>
                public const byte Info = 0xFE;
                /// <summary>
                /// Sets the file status in original file mode.
                /// </summary>
                public const byte Status = 0xF5;
                /// <summary>
                /// Sets the file type in original file mode.
                /// </summary>
                public const byte Type = 0xF7;
                /// <summary>
                /// Reads the file directory in original file mode.
                /// </summary>
                public const byte Directory = 0xFF;
            }

            public static class SDFileSystem
            {
                /// <summary>
                /// Creates a file in SD file mode.
                /// </summary>
                public const byte Create = 0x9C;
                /// <summary>
                /// Reads a file in SD file mode.
                /// </summary>
                public const byte Read = 0x9A;
                /// <summary>
                /// Writes a file in SD file mode.
                /// </summary>
                public const byte Write = 0x9D;
                /// <summary>
                /// Deletes all files in SD file mode.
                /// </summary>
                public const byte DeleteAll = 0x90;
                /// <summary>
                /// Deletes a file in SD file mode.
                /// </summary>
                public const byte Delete = 0x91;
                /// <summary>
                /// Gets the free blocks in SD file mode.
                /// </summary>
                public const byte FreeBlocks = 0x92;
                /// <summary>
                /// Sets the file status to archived in SD file mode.
                /// </summary>
                public const byte Status = 0x95;
                /// <summary>
                /// Sets the file type in SD file mode.
                /// </summary>
                public const byte Type = 0x97;
                /// <summary>
                /// Reads the file directory in SD file mode.
                /// </summary>
                public const byte Directory = 0x9F;
            }

            public static class SplitFile
            {
                /// <summary>
                /// Creates a split file in original file mode.
                /// </summary>
                public const byte Create = 0x8C;
                /// <summary>
                /// Reads a split file in original file mode.
                /// </summary>
                public const byte Read = 0x8A;
                /// <summary>
                /// Writes a split file in original file mode.
                /// </summary>
                public const byte Write = 0x8D;
                /// <summary>
                /// Gets the number of parts and length of a split file in original file mode.
                /// </summary>
                public const byte Info = 0x8E;
                /// <summary>
                /// Informs to SAM that a download is complete for a file in original file mode.
                /// </summary>
                public const byte Complete = 0x8B;
            }

            public static class Task
            {
                /// <summary>
                /// Retrieves information if there are tasks to ack.
                /// </summary>
                public const byte Check = 0x1C;
            }
        }

        /// <summary>
        /// A block is 256 pages of 256 bytes, which is 65536 bytes. A file of up to 127 blocks
        /// therefore holds at most 8,323,072 bytes in original mode.
        /// </summary>
        internal static class Memory
        {
            /// <summary>
            /// Number of bytes per page in original file mode.
            /// </summary>
            public const int OriginalPageSize = 256;
            /// <summary>
            /// Number of bytes per page in SD file mode.
            /// </summary>
            public const int SDPageSize = 512;
            /// <summary>
            /// Number of pages per block.
            /// </summary>
            public const int BlockPageCount = 256;
            /// <summary>
            /// Number of bytes per block.
            /// </summary>
            public const int BlockSize = OriginalPageSize * BlockPageCount;
            /// <summary>
            /// Maximum number of blocks per file.
            /// </summary>
            public const int MaxBlocksPerFile = 127;
            /// <summary>
            /// The first page of the analysis file is located in the second half of the block.
            /// </summary>
            public const byte AnalysisFilePageOffset = BlockPageCount / 2;
        }

        /// <summary>
        /// These are fixed offsets inside a packet. The data starts after one header byte, one
        /// instruction byte and two length bytes.
        /// </summary>
        internal static class PacketBytePosition
        {
            /// <summary>
            /// Start of packet header.
            /// </summary>
            public const int Header = 0;
            /// <summary>
            /// Position of instruction code.
            /// </summary>
            public const int Instruction = 1;
            /// <summary>
            /// Start of packet length.
            /// </summary>
            public const int Length = 2;
            /// <summary>
            /// Start of packet data.
            /// </summary>
            public const int Data = 4;
        }
    }
}
