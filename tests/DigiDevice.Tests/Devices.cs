using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Valnenix.digiDevice;
using Valvatec.DigitalTachograph.Entities;
using Valvatec.SmartanalysisD.UploadClient.ValnenixDigiDevice;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DigiDevice.Tests
{
	/// <summary>
	/// Plugs a device in: the HID layer finds devices at the loopback endpoints in
	/// DIGIDEVICE_HID_DEVICES, so pointing it at a port is plugging in, and clearing it unplugging.
	/// </summary>
	internal static class Usb
	{
		public static int FreePort()
		{
			var listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			int port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();
			return port;
		}

		/// <summary>
		/// The device list scans once a second after it is made; a device plugged in during that
		/// first scan is only seen on the next change, so plugging waits for it.
		/// </summary>
		private static readonly Lazy<Devices> devices = new Lazy<Devices>(() =>
		{
			Devices list = DeviceManager.Devices;
			Thread.Sleep(1500);
			return list;
		});

		public static void Plug(int port)
		{
			Assert.NotNull(devices.Value);
			Environment.SetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable, "127.0.0.1:" + port);
		}

		public static void Unplug()
		{
			Environment.SetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable, "");
		}

		public static T Wait<T>(System.Threading.Tasks.TaskCompletionSource<T> source, int seconds = 30)
		{
			Assert.True(source.Task.Wait(seconds * 1000), "timed out waiting for the device");
			return source.Task.Result;
		}
	}

	/// <summary>
	/// The digivu stand-in (stubs/DigivuStandIn) on a free port with a temporary folder as its SD card.
	/// </summary>
	internal sealed class DigivuStandIn : IDisposable
	{
		private readonly Process process;

		public DigivuStandIn(string arguments = "", params KeyValuePair<string, byte[]>[] files)
		{
			Folder = Path.Combine(Path.GetTempPath(), "digivu-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(Folder);
			foreach (var file in files)
			{
				File.WriteAllBytes(Path.Combine(Folder, file.Key), file.Value);
				File.SetLastWriteTimeUtc(Path.Combine(Folder, file.Key), Downloaded);
			}
			Port = Usb.FreePort();
			string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DigivuStandIn.exe");
			process = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\" {3}", exe, Port, Folder, arguments))
			{
				UseShellExecute = false,
				RedirectStandardOutput = true
			});
			Console = new StringBuilder();
			process.OutputDataReceived += (s, e) => { lock (Console) Console.AppendLine(e.Data); };
			process.BeginOutputReadLine();
			for (int i = 0; i < 100 && !Console.ToString().Contains("listening"); i++)
				Thread.Sleep(100);
			Assert.Contains("listening", Console.ToString());
		}

		public static readonly DateTime Downloaded = new DateTime(2026, 11, 10, 8, 30, 0, DateTimeKind.Utc);

		public int Port { get; }
		public string Folder { get; }
		public StringBuilder Console { get; }

		public void Dispose()
		{
			Usb.Unplug();
			process.Kill();
			process.WaitForExit();
			Directory.Delete(Folder, true);
		}
	}

	/// <summary>
	/// The reader as MainController sets it up and starts it, with what it reports.
	/// </summary>
	internal sealed class Reader : IDisposable
	{
		public readonly ValnenixVehicleUnitReader Source = new ValnenixVehicleUnitReader
		{
			DeviceWatcherConnectedString = "connected",
			DeviceWatcherInitalisingString = "initialising",
			FileProgressString = "file {0} of {1}: {2}%",
			DeviceReadCompleteString = "done",
			DeviceErrorString = "error"
		};
		public readonly List<FileReadCompleteEventArgs> Files = new List<FileReadCompleteEventArgs>();
		public readonly List<int> Progress = new List<int>();
		public readonly List<ulong> LowFreeSpace = new List<ulong>();
		public System.Threading.Tasks.TaskCompletionSource<int> ReadComplete = new System.Threading.Tasks.TaskCompletionSource<int>();
		public System.Threading.Tasks.TaskCompletionSource<bool> Removed = new System.Threading.Tasks.TaskCompletionSource<bool>();

		public Reader()
		{
			Source.FileReadComplete += (s, e) => Files.Add(e);
			Source.FileReadProgress += (s, e) => Progress.Add(e.PercentComplete);
			Source.DeviceLowFreeSpace += (s, free) => LowFreeSpace.Add(free);
			Source.DeviceReadComplete += (s, e) => ReadComplete.TrySetResult(e.FilesRead);
			Source.DeviceRemoved += (s, e) => Removed.TrySetResult(true);
			Source.StartSourceDevice();
		}

		/// <summary>
		/// Unplugs the device and plugs it in again; returns the number of files then read.
		/// </summary>
		public int Reconnect(int port)
		{
			Removed = new System.Threading.Tasks.TaskCompletionSource<bool>();
			ReadComplete = new System.Threading.Tasks.TaskCompletionSource<int>();
			Usb.Unplug();
			Usb.Wait(Removed);
			Usb.Plug(port);
			return Usb.Wait(ReadComplete);
		}

		public void Dispose()
		{
			Source.StopSourceDevice();
		}
	}
}
