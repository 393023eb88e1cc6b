// Stand-in for a digivu download device (no hardware here): listens on 127.0.0.1:PORT, greets each
// connection with its USB identity line (see stubs/ObveRix Hid) and then answers the 0x55 frames of the
// digiDevice protocol, with FOLDER as its SD card. With --card it is a digicard reader holding the driver card of
// that download file (.ddd); with --licence-dongle a licence dongle that holds no licence and signs nothing.
// Usage: mono DigivuStandIn.exe PORT FOLDER [--serial 19000123] [--version 2.10A] [--blocks 254] [--mass-storage]
//        [--card FILE | --licence-dongle]
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using ObveRix.Cryptography;

namespace DigivuStandIn
{
    public static class Program
    {
        private const byte OK = 160, ChecksumFailure = 172, Error = 174;
        private static readonly DateTime Epoch = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);

        private static readonly object state = new object();
        private static readonly List<TcpClient> clients = new List<TcpClient>();
        private static readonly Dictionary<byte, byte[]> sections = new Dictionary<byte, byte[]>();
        private static readonly HashSet<string> archived = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private static readonly MemoryStream firmware = new MemoryStream();
        private static TcpListener listener;
        private static int port;
        private static string folder, serial = "19000123", version = "2.10A";
        private static int blocks = 254;
        private static string product = "0b00\tdigivu2";
        private static CardEmulator.TachographCard card;
        private static bool dongle;

        public static void Main(string[] args)
        {
            port = int.Parse(args[0]);
            folder = Path.GetFullPath(args[1]);
            for (int i = 2; i < args.Length; i++)
            {
                switch (args[i])
                {
                    case "--serial": serial = args[++i]; break;
                    case "--version": version = args[++i]; break;
                    case "--blocks": blocks = int.Parse(args[++i]); break;
                    case "--mass-storage": sections[2] = MassStorage(true); break;
                    case "--card": card = new CardEmulator.TachographCard(args[++i]); product = "0c00\tdigicard"; Serial(args, "11000123"); break;
                    case "--licence-dongle": dongle = true; product = "0e00\tlicence dongle"; Serial(args, "30000123"); break;
                }
            }
            sections[1] = Concat(Pad(Encoding.ASCII.GetBytes(serial), 26), Time(new DateTime(2020, 1, 15, 0, 0, 0, DateTimeKind.Utc)));
            if (!sections.ContainsKey(2))
                sections[2] = MassStorage(false);
            sections[16] = new byte[] { 0xFE, 1, 1, 1 };
            sections[17] = new byte[] { 0xFF, 1, 1, 1 };
            sections[18] = new byte[] { 0xFE, 1, 0, 0 };
            sections[19] = new byte[5];
            sections[20] = new byte[8];
            Listen();
            Console.WriteLine("digivu {0} listening on 127.0.0.1:{1}, SD card {2}", serial, port, folder);
            Thread.Sleep(Timeout.Infinite);
        }

        /// <summary>A digicard's or dongle's serial begins with its device type, unless --serial gives one.</summary>
        private static void Serial(string[] args, string standard)
        {
            if (!args.Contains("--serial"))
                serial = standard;
        }

        /// <summary>digivu 2 configuration: mass storage, download control, standard profile, extended options.</summary>
        private static byte[] MassStorage(bool enabled)
        {
            return new byte[] { (byte)(enabled ? 0x80 : 0x00), 0x80, 0x00, 0xFF, 0x03, 0x04, 0x05, 0x00, 0x04, 0, 0, 0, 0, 0, 0, 0 };
        }

        private static void Listen()
        {
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            TcpListener current = listener;
            new Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        TcpClient client = current.AcceptTcpClient();
                        lock (clients)
                            clients.Add(client);
                        new Thread(() => Serve(client)) { IsBackground = true }.Start();
                    }
                }
                catch (SocketException) { }
                catch (ObjectDisposedException) { }
            }) { IsBackground = true }.Start();
        }

        /// <summary>Drops every connection, is away for two seconds and comes back, as after a reboot.</summary>
        private static void Reboot()
        {
            new Thread(() =>
            {
                Thread.Sleep(200);
                listener.Stop();
                lock (clients)
                {
                    foreach (TcpClient client in clients)
                        client.Close();
                    clients.Clear();
                }
                Console.WriteLine("rebooting");
                Thread.Sleep(2000);
                Listen();
            }).Start();
        }

        private static void Serve(TcpClient client)
        {
            var session = new Session();
            try
            {
                NetworkStream stream = client.GetStream();
                byte[] greeting = Encoding.ASCII.GetBytes(string.Format("vid_266b&pid_{1}\t{0}\tValnenix\t{2}\n", serial, product.Split('\t')[0], product.Split('\t')[1]));
                stream.Write(greeting, 0, greeting.Length);
                while (true)
                {
                    byte[] header = Read(stream, 4);
                    if (header == null)
                        break;
                    byte[] rest = Read(stream, (header[2] << 8 | header[3]) + 1);
                    if (rest == null)
                        break;
                    byte[] frame = Concat(header, rest);
                    byte[] reply;
                    if (header[0] != 0x55 || Sum(frame, frame.Length - 1) != frame[frame.Length - 1])
                        reply = Frame(ChecksumFailure, new[] { frame[frame.Length - 1] });
                    else
                    {
                        lock (state)
                            reply = (card != null ? CardAnswer(header[1], rest.Take(rest.Length - 1).ToArray()) : dongle ? DongleAnswer(header[1]) : null)
                                ?? Answer(session, header[1], rest.Take(rest.Length - 1).ToArray());
                    }
                    stream.Write(reply, 0, reply.Length);
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            finally
            {
                client.Close();
            }
        }

        private class Session
        {
            public int Id = new Random().Next(1, 0x7FFFFF);
            public bool Hello, Unlocked;
        }

        private class Entry
        {
            public ushort Id;
            public string Path;
        }

        /// <summary>The SD card's files by name; ids count from 1 in that order.</summary>
        private static List<Entry> Files()
        {
            return Directory.GetFiles(folder).OrderBy(f => f, StringComparer.Ordinal)
                .Select((f, i) => new Entry { Id = (ushort)(i + 1), Path = f }).ToList();
        }

        private static Entry File(byte[] data)
        {
            ushort id = (ushort)(data[0] << 8 | data[1]);
            return Files().FirstOrDefault(f => f.Id == id);
        }

        /// <summary>Tachograph file types: 1 driver card (starts with EF ICC), 2 VU data (0x76), 12 other.</summary>
        private static byte Type(byte[] start)
        {
            return start.Length > 1 && start[0] == 0x00 && start[1] == 0x02 ? (byte)1 : start.Length > 0 && start[0] == 0x76 ? (byte)2 : (byte)0x0C;
        }

        private static byte[] Answer(Session session, byte instruction, byte[] data)
        {
            switch (instruction)
            {
                case 0xAA: // acknowledge
                case 0x50: // begin configuration
                case 0x51: // end configuration
                    return Frame(OK);
                case 0xCA: // configuration read
                    byte[] section;
                    return sections.TryGetValue(data[0], out section) ? Frame(OK, section) : Failure(instruction, "No section " + data[0]);
                case 0xD3: // hello: the session id, encoded
                    session.Hello = true;
                    return Frame(OK, Encoding.ASCII.GetBytes(Numeric.Encrypt(session.Id)));
                case 0xD4: // authenticate: half the session id, encoded
                    session.Unlocked = session.Hello && Numeric.Decrypt(Encoding.ASCII.GetString(data)) == session.Id / 2;
                    return session.Unlocked ? Frame(OK) : Failure(instruction, "Authentication failed");
                case 0xCC: // configuration write: section, data, then the session and checksum, encoded
                    return ConfigWrite(session, data);
                case 0xD0: // firmware version
                    return Frame(OK, new[] { (byte)int.Parse(version.Split('.')[0]), (byte)int.Parse(version.Split('.')[1].Substring(0, 2)), (byte)version.Last() });
                case 0xDC: // message
                    Console.WriteLine("message: " + Encoding.ASCII.GetString(data, 5, Math.Max(0, data.Length - 6)));
                    return Frame(OK);
                case 0xD5: // reboot
                    Reboot();
                    return Frame(OK);
                case 0x92: // free blocks of 64 KiB
                    int used = Files().Sum(f => (int)((new FileInfo(f.Path).Length + 0xFFFF) / 0x10000));
                    return Frame(OK, new[] { (byte)((blocks - used) >> 8), (byte)(blocks - used) });
                case 0x9F: // directory entry by index; a trailing 1 lists unarchived files only
                    return DirectoryEntry(data);
                case 0x9A: // file page of 512 bytes
                    Entry file = File(data);
                    if (file == null)
                        return Failure(instruction, "No file");
                    byte[] contents = System.IO.File.ReadAllBytes(file.Path);
                    int start = (data[2] << 8 | data[3]) * 512;
                    return Frame(OK, contents.Skip(start).Take(512).ToArray());
                case 0x95: // archived bit
                    Entry marked = File(data);
                    if (marked == null)
                        return Failure(instruction, "No file");
                    if (data[2] != 0)
                        archived.Add(System.IO.Path.GetFileName(marked.Path));
                    else
                        archived.Remove(System.IO.Path.GetFileName(marked.Path));
                    return Frame(OK);
                case 0x91: // delete file
                    Entry deleted = File(data);
                    if (deleted != null)
                        System.IO.File.Delete(deleted.Path);
                    return Frame(OK);
                case 0xCB: // backup of the running firmware
                    firmware.SetLength(0);
                    return Frame(OK);
                case 0xCD: // firmware frame
                    firmware.Write(data, 0, data.Length);
                    return Frame(OK);
                case 0xCF: // restore: install the uploaded firmware and reboot
                    return Restore();
                default:
                    return Failure(instruction, "Unknown instruction");
            }
        }

        /// <summary>The digicard reader's card commands; null for the device commands it shares.</summary>
        private static byte[] CardAnswer(byte instruction, byte[] data)
        {
            switch (instruction)
            {
                // A card is reported as inserted every time, because the emulated card is loaded
                // from the file at start-up. A real reader answers from the state of its card
                // slot.
                case 0x47: // is a card inserted
                    return Frame(OK, new byte[] { 1 });
                case 0x40: // card reset: the answer to reset
                    card.Reset();
                    return Frame(OK, card.Atr);
                case 0x4C: // card command: an APDU and the card's response
                    return Frame(OK, card.Process(data));
                // The request timeout and the LED colour are only acknowledged here, and neither
                // setting is kept or applied.
                case 0x4A: // card request timeout
                case 0x49: // LED colour
                    return Frame(OK);
                default:
                    return null;
            }
        }

        /// <summary>
        /// The licence dongle's commands: every licence slot reads empty; writing licences and signing the
        /// serial number are refused, as the dongle holds no licence and no key.
        /// </summary>
        private static byte[] DongleAnswer(byte instruction)
        {
            switch (instruction)
            {
                case 0xFA: // licence page read
                    return Frame(OK, new byte[256]);
                case 0xFD: // licence page write
                case 0xE5: // set signed serial number
                case 0xE6: // get signed serial number
                case 0xE7: // upload key
                    return Failure(instruction, "No licence");
                default:
                    return null;
            }
        }

        private static byte[] DirectoryEntry(byte[] data)
        {
            int index = data[0] << 8 | data[1];
            var files = Files().Where(f => data.Length < 3 || !archived.Contains(Path.GetFileName(f.Path))).ToList();
            if (index >= files.Count)
                return Frame(OK);
            Entry entry = files[index];
            byte[] contents = System.IO.File.ReadAllBytes(entry.Path);
            string name = Path.GetFileName(entry.Path);
            return Frame(OK, Concat(
                new[] { (byte)(entry.Id >> 8), (byte)entry.Id, (byte)(archived.Contains(name) ? 1 : 0), Type(contents) },
                new[] { (byte)(contents.Length >> 16), (byte)(contents.Length >> 8), (byte)contents.Length },
                Time(System.IO.File.GetLastWriteTimeUtc(entry.Path)),
                Pad(Encoding.ASCII.GetBytes(name), 120)));
        }

        private static byte[] ConfigWrite(Session session, byte[] data)
        {
            if (!session.Unlocked || data.Length < 10)
                return Failure(0xCC, "Locked");
            byte[] body = data.Take(data.Length - 9).ToArray();
            if (Numeric.Decrypt(Encoding.ASCII.GetString(data, body.Length, 9)) != (session.Id << 8) + Sum(body, body.Length))
                return Failure(0xCC, "Bad session checksum");
            sections[body[0]] = body.Skip(1).ToArray();
            return Frame(OK);
        }

        /// <summary>
        /// Checks the uploaded image as the host does (0xAA header: 'V' major '.' minor edition at
        /// 9-14, checksum at 47, product mask at 56) and takes its version.
        /// </summary>
        private static byte[] Restore()
        {
            byte[] image = firmware.ToArray();
            if (image.Length < 64 || image[8] != 0xAA || image[9] != 'V')
                return Failure(0xCF, "No firmware");
            int checksum = 0;
            for (int i = 0; i < 8; i++)
                checksum = (checksum + ((i + 0x55) ^ image[i + 56])) & 0xFFFF;
            for (int i = 64; i < image.Length; i++)
                checksum = (checksum + image[i]) & 0xFFFF;
            string mask = Encoding.ASCII.GetString(image, 56, 8);
            if (checksum != Numeric.Decrypt(Encoding.ASCII.GetString(image, 47, 9)) || !serial.StartsWith(mask.Replace("_", "")))
                return Failure(0xCF, "Firmware rejected");
            version = string.Format("{0}.{1}{2}", (char)image[10], Encoding.ASCII.GetString(image, 12, 2), (char)image[14]);
            firmware.SetLength(0);
            Reboot();
            return Frame(OK);
        }

        private static byte[] Failure(byte instruction, string text)
        {
            return Frame(Error, Concat(new byte[] { instruction, 1 }, Encoding.ASCII.GetBytes(text)));
        }

        public static byte[] Frame(byte instruction, byte[] data = null)
        {
            data = data ?? new byte[0];
            byte[] frame = Concat(new byte[] { 0x55, instruction, (byte)(data.Length >> 8), (byte)data.Length }, data, new byte[1]);
            frame[frame.Length - 1] = Sum(frame, frame.Length - 1);
            return frame;
        }

        private static byte Sum(byte[] bytes, int count)
        {
            return (byte)bytes.Take(count).Sum(b => b);
        }

        private static byte[] Time(DateTime time)
        {
            uint s = (uint)(time - Epoch).TotalSeconds;
            return new[] { (byte)(s >> 24), (byte)(s >> 16), (byte)(s >> 8), (byte)s };
        }

        public static byte[] Pad(byte[] bytes, int length)
        {
            byte[] padded = new byte[length];
            Array.Copy(bytes, padded, Math.Min(length, bytes.Length));
            return padded;
        }

        public static byte[] Concat(params byte[][] arrays)
        {
            return arrays.SelectMany(a => a).ToArray();
        }

        public static byte[] Read(Stream stream, int count)
        {
            byte[] buffer = new byte[count];
            for (int offset = 0, read; offset < count; offset += read)
                if ((read = stream.Read(buffer, offset, count - offset)) == 0)
                    return null;
            return buffer;
        }
    }
}
