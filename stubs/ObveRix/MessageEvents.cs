// Stand-in for ObveRix.Utilities.MessageEvents: instead of a hidden window receiving WM_DEVICECHANGE, a
// timer watches the loopback HID devices (see Hid) and the serial ports (see DeviceInterfaceSearcher) and
// raises the device arrival and removal messages.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using Message = System.Windows.Forms.Message;

namespace ObveRix.Utilities
{
    public class MessageReceivedEventArgs : EventArgs
    {
        public MessageReceivedEventArgs(Message message)
        {
            Message = message;
        }

        public Message Message { get; }
    }

    public static class MessageEvents
    {
        private const int WM_DEVICECHANGE = 0x0219;
        private const int DBT_DEVICEARRIVAL = 0x8000;
        private const int DBT_DEVICEREMOVECOMPLETE = 0x8004;
        private const int DBT_DEVTYP_DEVICEINTERFACE = 5;

        private static readonly HashSet<int> watched = new HashSet<int>();
        private static HashSet<string> present = new HashSet<string>();
        private static Timer timer;

        public static event EventHandler<MessageReceivedEventArgs> MessageReceived;

        public static IntPtr WindowHandle
        {
            get { return IntPtr.Zero; }
        }

        public static void WatchMessage(int message)
        {
            lock (watched)
            {
                watched.Add(message);
                if (timer == null)
                {
                    present = Present();
                    timer = new Timer(o => Poll(), null, 500, 500);
                }
            }
        }

        private static HashSet<string> Present()
        {
            string folder = DeviceInterfaceSearcher.Folder;
            return new HashSet<string>(Hid.PresentEndpoints().Concat(Directory.Exists(folder) ? Directory.GetFileSystemEntries(folder) : new string[0]));
        }

        private static void Poll()
        {
            if (!Monitor.TryEnter(timer))
                return;
            try
            {
                var now = Present();
                bool removed = present.Except(now).Any(), added = now.Except(present).Any();
                present = now;
                if (removed)
                    Raise(DBT_DEVICEREMOVECOMPLETE);
                if (added)
                    Raise(DBT_DEVICEARRIVAL);
            }
            finally
            {
                Monitor.Exit(timer);
            }
        }

        /// <summary>Sends WM_DEVICECHANGE with a DEV_BROADCAST_HDR for a device interface in lParam.</summary>
        private static void Raise(int eventType)
        {
            if (!watched.Contains(WM_DEVICECHANGE))
                return;
            IntPtr header = Marshal.AllocHGlobal(12);
            try
            {
                Marshal.WriteInt32(header, 0, 12);
                Marshal.WriteInt32(header, 4, DBT_DEVTYP_DEVICEINTERFACE);
                Marshal.WriteInt32(header, 8, 0);
                MessageReceived?.Invoke(null, new MessageReceivedEventArgs(Message.Create(WindowHandle, WM_DEVICECHANGE, new IntPtr(eventType), header)));
            }
            finally
            {
                Marshal.FreeHGlobal(header);
            }
        }
    }
}
