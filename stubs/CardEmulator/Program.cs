// Stand-in for a tachograph driver card (generation 1 or 2) in a PC/SC reader: connects to the
// vsmartcard-vpcd virtual reader that pcscd runs and answers the card's APDUs from a driver-card
// download file (.ddd). Card in = program running, card out = program stopped.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace CardEmulator
{
	internal static class Program
	{
		// vpcd's port for the first virtual reader ("Virtual PCD 00 00").
		private const int DefaultVpcdPort = 35963;

		private static int Main(string[] args)
		{
			if (args.Length < 1)
			{
				Console.Error.WriteLine("usage: mono CardEmulator.exe <driver card .ddd> [vpcd port, default 35963]");
				return 2;
			}
			TachographCard card = new TachographCard(args[0]);
			int port = args.Length > 1 ? int.Parse(args[1]) : DefaultVpcdPort;
			try
			{
				using (TcpClient client = new TcpClient())
				{
					client.Connect(IPAddress.Loopback, port);
					NetworkStream stream = client.GetStream();
					Console.WriteLine("card inserted: " + args[0]);
					byte[] message;
					while ((message = Receive(stream)) != null)
					{
						// A one-byte message is a vpcd control code: 0 power off, 1 power on,
						// 2 reset, 4 get ATR. Anything longer is a command APDU.
						if (message.Length == 1)
						{
							if (message[0] == 4)
							{
								Send(stream, card.Atr);
							}
							else
							{
								card.Reset();
							}
						}
						else
						{
							Send(stream, card.Process(message));
						}
					}
				}
			}
			catch (SocketException ex)
			{
				Console.Error.WriteLine("vpcd on 127.0.0.1:" + port + " is not reachable (is pcscd running?): " + ex.Message);
				return 1;
			}
			return 0;
		}

		// vpcd frames every message with a two-byte big-endian length.
		private static byte[] Receive(Stream stream)
		{
			byte[] header = ReadExactly(stream, 2);
			return header == null ? null : ReadExactly(stream, (header[0] << 8) | header[1]);
		}

		private static byte[] ReadExactly(Stream stream, int count)
		{
			byte[] buffer = new byte[count];
			int read = 0;
			while (read < count)
			{
				int n = stream.Read(buffer, read, count - read);
				if (n <= 0)
				{
					return null;
				}
				read += n;
			}
			return buffer;
		}

		private static void Send(Stream stream, byte[] data)
		{
			byte[] frame = new byte[data.Length + 2];
			frame[0] = (byte)(data.Length >> 8);
			frame[1] = (byte)data.Length;
			Array.Copy(data, 0, frame, 2, data.Length);
			stream.Write(frame, 0, frame.Length);
			stream.Flush();
		}
	}
}
