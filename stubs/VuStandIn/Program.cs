// Stand-in for a digiblu direct downloader with a vehicle unit behind it (no Bluetooth or K-line here): PORT is
// one end of a serial port pair (socat), the other end is found as the downloader's Bluetooth serial port. In
// command mode (after "+++") it answers the downloader's 0x55 frames; once it leaves command mode it is the VU,
// answering the VU download protocol (K-line frames of the tachograph standard) from VUFILE, a generation 1 VU
// download file (.ddd) that holds the overview and technical data.
// Usage: mono VuStandIn.exe PORT VUFILE [--serial 12000042]
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using static DigivuStandIn.Program;

namespace VuStandIn
{
    public static class Program
    {
        private const byte OK = 160, Error = 174;
        private static readonly DateTime Epoch = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);

        private static readonly List<KeyValuePair<byte, byte[]>> blocks = new List<KeyValuePair<byte, byte[]>>();
        private static readonly Queue<byte[]> subMessages = new Queue<byte[]>();
        private static string serial = "12000042";
        private static Stream port, portOut;

        public static void Main(string[] args)
        {
            for (int i = 2; i < args.Length; i++)
                if (args[i] == "--serial")
                    serial = args[++i];
            Split(File.ReadAllBytes(args[1]));
            // One stream each way: a stream that both reads and writes would write back what it had read.
            port = new FileStream(args[0], FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1);
            portOut = new FileStream(args[0], FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1);
            Console.WriteLine("digiblu {0} listening on {1}, VU file {2}", serial, args[0], args[1]);
            bool commandMode = false;
            int first;
            while ((first = port.ReadByte()) >= 0)
            {
                if (first == 0x2B) // "+++": command mode
                {
                    Read(2);
                    commandMode = true;
                }
                else if (commandMode)
                {
                    byte[] header = Concat(new[] { (byte)first }, Read(3));
                    byte[] data = Read((header[2] << 8 | header[3]) + 1);
                    Write(Command(header[1], data.Take(data.Length - 1).ToArray(), ref commandMode));
                }
                else
                {
                    // Format byte 0x80 with target, source and length; or 0x8L with the length in it.
                    byte[] header = Read(2);
                    int length = (first & 0x3F) != 0 ? first & 0x3F : Read(1)[0];
                    byte[] data = Read(length + 1);
                    byte[] reply = Vehicle(data.Take(length).ToArray());
                    Write(WithSum(Concat(new byte[] { 0x80, header[1], header[0], (byte)reply.Length }, reply)));
                }
            }
        }

        /// <summary>The downloader's own commands: acknowledge, identity, port set-up and leaving command mode.</summary>
        private static byte[] Command(byte instruction, byte[] data, ref bool commandMode)
        {
            switch (instruction)
            {
                case 0xAA: // acknowledge
                case 0xC9: // configure the K-line port
                    return Frame(OK);
                case 0xCA: // configuration read: section 1 is the identity
                    if (data[0] != 1)
                        return Frame(Error, Concat(new byte[] { instruction, 1 }, Encoding.ASCII.GetBytes("No section")));
                    uint built = (uint)(new DateTime(2020, 1, 15, 0, 0, 0, DateTimeKind.Utc) - Epoch).TotalSeconds;
                    return Frame(OK, Concat(Pad(Encoding.ASCII.GetBytes(serial), 26), new[] { (byte)(built >> 24), (byte)(built >> 16), (byte)(built >> 8), (byte)built }));
                case 0xDE: // exit command mode, with the PIN the serial number gives
                    if ((data[0] << 8 | data[1]) != Pin())
                        return Frame(Error, Concat(new byte[] { instruction, 1 }, Encoding.ASCII.GetBytes("Wrong PIN")));
                    commandMode = false;
                    return Frame(OK);
                default:
                    return Frame(Error, Concat(new byte[] { instruction, 1 }, Encoding.ASCII.GetBytes("Unknown instruction")));
            }
        }

        private static int Pin()
        {
            int number = int.Parse(serial);
            number = 0xFFFF - (((number & 0xFF) << 8) + ((number & 0xFF0000) >> 16)) ^ 0xAAAA;
            return int.Parse(number.ToString("d5").Substring(1, 4));
        }

        /// <summary>The VU's answer to a request: its positive response, or 7F, the service and the reason.</summary>
        private static byte[] Vehicle(byte[] request)
        {
            byte service = request[0];
            switch (service)
            {
                case 0x81: return new byte[] { 0xC1, 0xEA, 0x8F };  // start communication
                case 0x10: return new byte[] { 0x50, 0x81 };        // start diagnostic session
                case 0x35: return new byte[] { 0x75, 0xFF };        // request upload
                case 0x37: return new byte[] { 0x77 };              // request transfer exit
                case 0x82: return new byte[] { 0xC2 };              // stop communication
                case 0x36: return Transfer(request[1], request.Skip(2).ToArray());
                case 0x83: return subMessages.Count > 0 ? subMessages.Dequeue() : new byte[] { 0x7F, service, 0x24 };
                case 0x22: return ReadData(request[1] << 8 | request[2]);
                default: return new byte[] { 0x7F, service, 0x11 };  // the K-line speed stays as it is
            }
        }

        /// <summary>
        /// A TREP's data (an activity day by its date) as one response, or in sub-messages of 255 bytes
        /// (76, TREP, counter, data) that the host acknowledges one by one.
        /// </summary>
        private static byte[] Transfer(byte trep, byte[] parameter)
        {
            byte[] data = blocks.Where(b => b.Key == trep && (trep != 0x02 || Day(b.Value, 0) == Day(parameter, 0))).Select(b => b.Value).FirstOrDefault();
            if (data == null)
                return new byte[] { 0x7F, 0x36, (byte)(trep == 0x00 ? 0x12 : 0x10) };
            if (data.Length + 2 < 255)
                return Concat(new byte[] { 0x76, trep }, data);
            subMessages.Clear();
            for (int offset = 0, counter = 1; offset <= data.Length; offset += 251, counter++)
                subMessages.Enqueue(Concat(new byte[] { 0x76, trep, (byte)(counter >> 8), (byte)counter }, data.Skip(offset).Take(251).ToArray()));
            return subMessages.Dequeue();
        }

        /// <summary>ReadDataByIdentifier from the overview (VIN, registration) and the technical data.</summary>
        private static byte[] ReadData(int identifier)
        {
            byte[] overview = Block(0x01), technical = Block(0x05), value = null;
            switch (identifier)
            {
                case 0xF18A: value = technical?.Take(36).ToArray(); break;           // manufacturer name
                case 0xF187: value = technical?.Skip(72).Take(16).ToArray(); break;  // part number
                case 0xF188: value = technical?.Skip(96).Take(4).ToArray(); break;   // software version
                case 0xF190: value = overview?.Skip(388).Take(17).ToArray(); break;  // VIN
                case 0xF97E: value = overview?.Skip(406).Take(14).ToArray(); break;  // registration
                case 0xF97D: value = Encoding.ASCII.GetBytes("   "); break;           // the file holds the member state only as a number
                case 0xF922:                                                          // next calibration: of the last calibration, as an FMS date
                    if (technical != null && technical[136] > 0)
                    {
                        DateTime next = Epoch.AddSeconds(ToUInt32(technical, 137 + (technical[136] - 1) * 167 + 163));
                        value = new[] { (byte)next.Month, (byte)(next.Day * 4), (byte)(next.Year - 1985) };
                    }
                    break;
            }
            if (value == null)
                return new byte[] { 0x7F, 0x22, 0x31 };
            return Concat(new byte[] { 0x62, (byte)(identifier >> 8), (byte)identifier }, value);
        }

        private static byte[] Block(byte trep)
        {
            return blocks.Where(b => b.Key == trep).Select(b => b.Value).FirstOrDefault();
        }

        /// <summary>
        /// Splits the file into its TREP blocks (76, TREP, data) by the generation 1 layouts of the standard:
        /// fixed parts, and record counts before their records; each block ends with its 128-byte signature.
        /// </summary>
        private static void Split(byte[] file)
        {
            for (int start = 0; start + 2 <= file.Length && file[start] == 0x76; )
            {
                byte trep = file[start + 1];
                int p = start + 2;
                switch (trep)
                {
                    case 0x01: // certificates, VIN, registration, times, period, slots, last download; company locks, controls
                        p += 388 + 17 + 15 + 4 + 8 + 1 + 58;
                        p += 1 + 98 * file[p];
                        p += 1 + 31 * file[p];
                        break;
                    case 0x02: // date, odometer; card insertions, activity changes, places, specific conditions
                        p += 4 + 3;
                        p += 2 + 129 * ToUInt16(file, p);
                        p += 2 + 2 * ToUInt16(file, p);
                        p += 1 + 28 * file[p];
                        p += 2 + 5 * ToUInt16(file, p);
                        break;
                    case 0x03: // faults, events, over-speeding control, over-speeding events, time adjustments
                        p += 1 + 82 * file[p];
                        p += 1 + 83 * file[p];
                        p += 9;
                        p += 1 + 31 * file[p];
                        p += 1 + 98 * file[p];
                        break;
                    case 0x04: // detailed speed blocks
                        p += 2 + 64 * ToUInt16(file, p);
                        break;
                    case 0x05: // VU identification, paired sensor, calibrations
                        p += 116 + 20;
                        p += 1 + 167 * file[p];
                        break;
                    default:
                        throw new InvalidDataException("Not a generation 1 VU file: TREP " + trep);
                }
                p += 128;
                blocks.Add(new KeyValuePair<byte, byte[]>(trep, file.Skip(start + 2).Take(p - start - 2).ToArray()));
                start = p;
            }
        }

        private static DateTime Day(byte[] data, int offset)
        {
            return Epoch.AddSeconds(ToUInt32(data, offset)).Date;
        }

        private static int ToUInt16(byte[] data, int offset)
        {
            return data[offset] << 8 | data[offset + 1];
        }

        private static uint ToUInt32(byte[] data, int offset)
        {
            return (uint)(data[offset] << 24 | data[offset + 1] << 16 | data[offset + 2] << 8 | data[offset + 3]);
        }

        private static byte[] WithSum(byte[] frame)
        {
            return Concat(frame, new[] { (byte)frame.Sum(b => b) });
        }

        private static byte[] Read(int count)
        {
            byte[] bytes = DigivuStandIn.Program.Read(port, count);
            if (bytes == null)
                throw new EndOfStreamException();
            return bytes;
        }

        private static void Write(byte[] bytes)
        {
            portOut.Write(bytes, 0, bytes.Length);
            portOut.Flush();
        }
    }
}
