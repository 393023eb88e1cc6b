/*
 * ScriptedDevice plays a digivu on a loopback TCP port and plugs itself in through Usb.Plug. Each
 * connection gets its own thread, which sends the identity line, then reads frames and records
 * them. It answers the handshake (0xAA) and the serial query (0xCA with 1) by itself; every other
 * frame goes to the test's callback. RuleTests uses it to check that faulty replies raise the
 * matching exceptions, and that a device without an SD card is read through block, directory and
 * page instructions.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Valnenix.digiDevice;
using Valvatec.TestData;
using Xunit;

namespace DigiDevice.Tests
{
	/// <summary>
	/// A device that answers each frame as the test says (null: no answer), for the replies a
	/// well-behaved digivu never gives and for a digivu of the original file system.
	/// </summary>
	internal sealed class ScriptedDevice : IDisposable
	{
		/// <summary>
		/// Port 0 lets the OS choose a free loopback port; Usb.Plug advertises it at 768.
		/// </summary>
		private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
		/// <summary>
		/// Each entry is 0x55, the instruction, then the data, without the length bytes and
		/// checksum, so f[1] is the instruction and f[3] is the second data byte. Read it under a
		/// lock, because serving threads add to it.
		/// </summary>
		public readonly List<byte[]> Frames = new List<byte[]>();

		public ScriptedDevice(Func<byte, byte[], byte[]> answer)
		{
			listener.Start();
			new Thread(() =>
			{
				try
				{
					while (true)
					{
						TcpClient client = listener.AcceptTcpClient();
						new Thread(() => Serve(client, answer)) { IsBackground = true }.Start();
					}
				}
				catch (SocketException) { }
			}) { IsBackground = true }.Start();
			Usb.Plug(((IPEndPoint)listener.LocalEndpoint).Port);
		}

		private void Serve(TcpClient client, Func<byte, byte[], byte[]> answer)
		{
			using (client)
			using (var stream = client.GetStream())
			{
				byte[] greeting = Encoding.ASCII.GetBytes("vid_266b&pid_0b00\t5000123\tValnenix\tdigivu\n");
				stream.Write(greeting, 0, greeting.Length);
				var reader = new BinaryReader(stream);
				try
				{
					while (true)
					{
						byte[] header = reader.ReadBytes(4);
						// The two length bytes are big-endian, and one more byte is read for the
						// checksum. It is dropped unchecked. When the client closes, ReadBytes
						// returns a short array and indexing it throws; the catch below ends the
						// session.
						byte[] rest = reader.ReadBytes((header[2] << 8 | header[3]) + 1);
						byte[] data = rest.Take(rest.Length - 1).ToArray();
						lock (Frames)
							Frames.Add(header.Take(2).Concat(data).ToArray());
						// A null from the callback sends nothing, which leaves the client to time
						// out.
						byte[] reply = header[1] == 0xAA ? Ok() : header[1] == 0xCA && data[0] == 1 ? Ok(Encoding.ASCII.GetBytes("5000123".PadRight(26, '\0')).Concat(new byte[4]).ToArray()) : answer(header[1], data);
						if (reply != null)
							stream.Write(reply, 0, reply.Length);
					}
				}
				catch (Exception) { }
			}
		}

		public static byte[] Frame(byte instruction, params byte[] data)
		{
			// A frame is 0x55, the instruction, a big-endian data length, the data and a checksum
			// byte.
			byte[] frame = new byte[] { 0x55, instruction, (byte)(data.Length >> 8), (byte)data.Length }.Concat(data).Concat(new byte[1]).ToArray();
			// The checksum byte is still 0 when summed, so it becomes the low byte of the sum of
			// all the other bytes. For Ok() that is 0x55 + 0xA0 = 0xF5.
			frame[frame.Length - 1] = (byte)frame.Sum(b => b);
			return frame;
		}

		public static byte[] Ok(params byte[] data)
		{
			return Frame(160, data);
		}

		/// <summary>
		/// Completes on the first DeviceConnected from any device and detaches the handler
		/// afterwards.
		/// </summary>
		public Device Connect()
		{
			var connected = new System.Threading.Tasks.TaskCompletionSource<Device>();
			DeviceConnectionEventHandler handler = (s, e) => connected.TrySetResult(e.Device);
			DeviceManager.Devices.DeviceConnected += handler;
			try
			{
				return Usb.Wait(connected);
			}
			finally
			{
				DeviceManager.Devices.DeviceConnected -= handler;
			}
		}

		public void Dispose()
		{
			// Unplugging first lets the HID layer drop the device before the listener goes away.
			Usb.Unplug();
			listener.Stop();
		}
	}

	public class RuleTests
	{
		[Fact]
		public void FaultyRepliesThrowTheirErrors()
		{
			using (var device = new ScriptedDevice((instruction, data) =>
			{
				switch (instruction)
				{
					case 0xD0: // firmware version with a wrong checksum
						byte[] reply = ScriptedDevice.Ok(2, 10, (byte)'A');
						// Adding one to the final byte breaks the checksum, while the payload
						// stays a valid 2.10A version.
						reply[reply.Length - 1]++;
						return reply;
					case 0xDC: // message: error acknowledge
						// Instruction 174 carries the failing instruction, an error code and text;
						// the test expects them back as Instruction, ErrorCode and Message.
						return ScriptedDevice.Frame(174, new byte[] { 0xDC, 7 }.Concat(Encoding.ASCII.GetBytes("Display busy")).ToArray());
					case 0xCB: // backup: the device saw a wrong checksum
						return ScriptedDevice.Frame(172, 0);
					default: // reboot: no answer
						return null;
				}
			}))
			{
				Device digivu = device.Connect();

				Assert.Throws<ChecksumFailureException>(() => digivu.FirmwareVersion);
				var error = Assert.Throws<AcknowledgeErrorException>(() => digivu.Message(1, 2, 19, 5, "text"));
				Assert.Equal(new object[] { (byte)0xDC, (byte)7, "Display busy" }, new object[] { error.Instruction, error.ErrorCode, error.Message });
				// Reboot falls to the default case, which gets no answer, so the acknowledge times
				// out.
				Assert.Throws<AcknowledgeTimeoutException>(() => digivu.Reboot());
				Assert.Throws<ChecksumFailureException>(() => digivu.Backup());
			}
		}

		[Fact]
		public void DeviceWithoutSdCardIsReadThroughItsOriginalFileSystem()
		{
			// 600 bytes span three 256-byte pages (0, 1, 2), the last holding 88 bytes.
			byte[] contents = TachoFileBuilder.VuDownload(false).Take(600).ToArray();
			// The same four bytes are returned in every file info reply.
			byte[] downloaded = { 0x6A, 0x00, 0x00, 0x00 };
			using (var device = new ScriptedDevice((instruction, data) =>
			{
				switch (instruction)
				{
					case 0xCA: return ScriptedDevice.Ok(0x04); // digivu configuration
					case 0xDC: return ScriptedDevice.Ok(); // message
					// An error acknowledge to 0x92 tells the reader that there is no SD card, so
					// it reads the directory of blocks instead.
					case 0x92: return ScriptedDevice.Frame(174, 0x92, 1); // no SD card
					case 0xFF: return ScriptedDevice.Ok(5, 9); // directory: blocks 5 and 9
					case 0xFE: // file info: VU data, file 9 archived
						// 0x0258 is the length 600. Block 9 gets 0x12 and block 5 gets 0x02, and
						// only one file is expected to be read.
						return ScriptedDevice.Ok(new byte[] { (byte)(data[0] == 9 ? 0x12 : 0x02), 0, 0x02, 0x58 }.Concat(downloaded).Concat(new byte[56]).ToArray());
					case 0xFB: return ScriptedDevice.Ok(data[0]); // blocks of the file
					// data[1] is the page index; the page is padded with zeros to a full 256
					// bytes.
					case 0xFA: return ScriptedDevice.Ok(contents.Skip(data[1] * 256).Concat(new byte[256]).Take(256).ToArray()); // page
					case 0xF5: return ScriptedDevice.Ok(); // status
					// 200 free blocks keeps the reader from reporting low free space, which 896
					// checks.
					case 0xF2: return ScriptedDevice.Ok(0, 200); // free blocks
					// Any other instruction gets an error acknowledge with code 1.
					default: return ScriptedDevice.Frame(174, instruction, 1);
				}
			}))
			using (var reader = new Reader())
			{
				Assert.Equal(1, Usb.Wait(reader.ReadComplete));

				Assert.Equal(contents, reader.Files.Single().File.Contents);
				Assert.StartsWith("M_20260510_0348_", reader.Files.Single().OriginalFilename);
				lock (device.Frames)
				{
					Assert.Equal(new[] { 0, 1, 2 }, device.Frames.Where(f => f[1] == 0xFA).Select(f => (int)f[3]));
					// Exactly one status frame is sent, and it names block 5, the file that was
					// read.
					Assert.Equal(new byte[] { 0xF5, 5, 0x10 }, device.Frames.Single(f => f[1] == 0xF5).Skip(1).ToArray());
				}
				Assert.Empty(reader.LowFreeSpace);
			}
		}
	}
}
