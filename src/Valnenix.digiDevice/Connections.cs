/*
 * Turns Windows device-change messages into static events. The static constructor, on Windows NT
 * platforms, registers the message window from ObveRix.Utilities.MessageEvents for two device
 * interface classes, then asks MessageEvents to watch WM_DEVICECHANGE. Each arrival or
 * remove-complete message raises DeviceChange with the event code and header device type, followed
 * by ConnectionAdded or ConnectionRemoved; every other message is ignored.
 */
using System;
using System.Runtime.InteropServices;

namespace Valnenix.digiDevice
{
    /// <summary>
    /// Holds connection information - not thread safe!
    /// </summary>
    internal static class Connections
    {
        /// <summary>
        /// Message and event codes as Windows defines them for WM_DEVICECHANGE notifications.
        /// </summary>
        private const int WM_DEVICECHANGE = 0x0219;

        private const int DBT_DEVICEARRIVAL = 0x8000;
        private const int DBT_DEVICEREMOVECOMPLETE = 0x8004;

        // OEM-defined device type
        private const int DBT_DEVTYP_OEM = 0x00000000;
        // devnode number
        private const int DBT_DEVTYP_DEVNODE = 0x00000001;
        // logical volume device
        private const int DBT_DEVTYP_VOLUME = 0x00000002;
        // port device (serial or parallel)
        private const int DBT_DEVTYP_PORT = 0x00000003;
        // network resources
        private const int DBT_DEVTYP_NET = 0x00000004;
        // device interface class
        private const int DBT_DEVTYP_DEVICEINTERFACE = 0x00000005;
        // device handle
        private const int DBT_DEVTYP_HANDLE = 0x00000006;

        private const int DEVICE_NOTIFY_WINDOW_HANDLE = 0;

        /// <summary>
        /// Filter passed to RegisterDeviceNotification; dbcc_name is marshalled inline as 255
        /// characters, and dbcc_size is filled from Marshal.SizeOf of this whole layout.
        /// </summary>
        private struct DEV_BROADCAST_DEVICEINTERFACE
        {
            public int dbcc_size;
            public int dbcc_devicetype;
            public int dbcc_reserved;
            public Guid dbcc_classguid;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 255)]
            public string dbcc_name;
        }

        /// <summary>
        /// The common header at the start of every device-change structure; only the device type is
        /// read from it.
        /// </summary>
        private struct DEV_BROADCAST_HDR
        {
            public uint dbch_size;
            public uint dbch_devicetype;
            public uint dbch_reserved;
        }

        /// <summary>
        /// Raised when a new HID connection exists
        /// </summary>
        public static event EventHandler ConnectionAdded;
        /// <summary>
        /// Raised when a HID connection is removed
        /// </summary>
        public static event EventHandler ConnectionRemoved;

        /// <summary>
        /// Raised when a connection (USB or Bluetooth etc) is made or disconnected.
        /// </summary>
        public static event DeviceChangeEventHandler DeviceChange;

        static Connections()
        {
            // RegisterDeviceNotification is Windows' own; elsewhere (Mono) the messages come unregistered.
            if (Environment.OSVersion.Platform == PlatformID.Win32NT)
            {
            // Registration names the window owned by MessageEvents, since the notifications arrive
            // as messages to that window handle; the returned handles are kept in the static
            // fields below.
            handleHIDDeviceNotification = RegisterDevice(new Guid("{4d1e55b2-f16f-11cf-88cb-001111000030}"));
            handleSCDeviceNotification = RegisterDevice(new Guid("{50dd5230-ba8a-11d1-bf5d-0000f805f530}"));
            }

            // Watching and subscribing happen on every platform; only the registration above is
            // skipped outside Windows NT.
            ObveRix.Utilities.MessageEvents.WatchMessage(WM_DEVICECHANGE);
            ObveRix.Utilities.MessageEvents.MessageReceived += MessageEvents_MessageReceived;
        }

        private static void OnConnectionAdded()
        {
            // The handler is copied to a local first so an unsubscribe between the null check and
            // the call cannot leave a null to invoke; the sender is null because the class is
            // static.
            var handler = ConnectionAdded;
            if (handler != null) handler(null, new EventArgs());
        }

        private static void OnConnectionRemoved()
        {
            var handler = ConnectionRemoved;
            if (handler != null) handler(null, new EventArgs());
        }

        private static void OnDeviceChange(DeviceChangeEventArgs e)
        {
            var handler = DeviceChange;
            if (handler != null) handler(null, e);
        }

        /// <summary>
        /// DeviceChange is raised before ConnectionAdded or ConnectionRemoved, so its subscribers
        /// see the raw event code before the added or removed listeners run.
        /// </summary>
        private static void MessageEvents_MessageReceived(object sender, ObveRix.Utilities.MessageReceivedEventArgs e)
        {
            if (e.Message.Msg == WM_DEVICECHANGE)
                if (e.Message.WParam.ToInt32() == DBT_DEVICEARRIVAL)
                {
                    // lParam points at a broadcast structure whose first fields form the common
                    // header, so reading just the header is enough to get the device type.
                    DEV_BROADCAST_HDR hdr = (DEV_BROADCAST_HDR)Marshal.PtrToStructure(e.Message.LParam, typeof(DEV_BROADCAST_HDR));
                    OnDeviceChange(new DeviceChangeEventArgs(e.Message.WParam.ToInt32(), hdr.dbch_devicetype));
                    OnConnectionAdded();
                }
                else if (e.Message.WParam.ToInt32() == DBT_DEVICEREMOVECOMPLETE)
                {
                    DEV_BROADCAST_HDR hdr = (DEV_BROADCAST_HDR)Marshal.PtrToStructure(e.Message.LParam, typeof(DEV_BROADCAST_HDR));
                    OnDeviceChange(new DeviceChangeEventArgs(e.Message.WParam.ToInt32(), hdr.dbch_devicetype));
                    OnConnectionRemoved();
                }
        }

        [DllImport("user32.dll", SetLastError = true)]
        private static extern IntPtr RegisterDeviceNotification(IntPtr hRecipient, IntPtr NotificationFilter, uint Flags);

        private static IntPtr RegisterDevice(Guid guid)
        {
            DEV_BROADCAST_DEVICEINTERFACE devBroadcastDeviceInterface = new DEV_BROADCAST_DEVICEINTERFACE();

            int size = Marshal.SizeOf(devBroadcastDeviceInterface);
            devBroadcastDeviceInterface.dbcc_size = size;
            devBroadcastDeviceInterface.dbcc_devicetype = DBT_DEVTYP_DEVICEINTERFACE;
            devBroadcastDeviceInterface.dbcc_classguid = guid;

            // The filter is copied into unmanaged memory from the global heap because
            // RegisterDeviceNotification takes a pointer to it.
            IntPtr devBroadcastDeviceInterfaceBuffer = Marshal.AllocHGlobal(size);
            Marshal.StructureToPtr(devBroadcastDeviceInterface, devBroadcastDeviceInterfaceBuffer, true);
            // Flags 0 tells Windows the recipient is a window handle; the returned handle is zero
            // when registration fails.
            return RegisterDeviceNotification(ObveRix.Utilities.MessageEvents.WindowHandle, devBroadcastDeviceInterfaceBuffer, DEVICE_NOTIFY_WINDOW_HANDLE);
        }

        private static IntPtr handleHIDDeviceNotification;
        private static IntPtr handleSCDeviceNotification;
    }
}
