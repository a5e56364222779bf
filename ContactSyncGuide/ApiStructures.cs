using System;
using System.Runtime.InteropServices;

namespace ContactSyncGuide
{
	/// <summary>
	/// An AFC connection.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack = 1)]
	struct afc_connection
	{
		private UInt32 handle;
		private UInt32 unknown0;
		private byte unknown1;

		/// <summary>
		/// Keeps the following UInt32 on a four-byte boundary after the single byte.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
		private byte[] padding;

		private UInt32 unknown2;
		private UInt32 unknown3;
		private UInt32 unknown4;
		private UInt32 fs_block_size;
		private UInt32 sock_block_size;
		private UInt32 io_timeout;
		private IntPtr afc_lock;
		private UInt32 context;
	}

	/// <summary>
	/// A directory returned by AFC.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack = 1)]
	struct afc_directory
	{
		/// <summary>
		/// Treated only as an opaque handle; no bytes are marshalled.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValArray, SizeConst = 0)]
		private byte[] unknown;
	}

	/// <summary>
	/// What MobileDevice passes to DeviceNotificationCallback: the device and whether it came or went.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	internal struct AMDeviceNotificationCallbackInfo
	{
		public IntPtr dev_ptr;
		public NotificationMessage msg;
	}

	/// <summary>
	/// A device in recovery mode, as DeviceRestoreNotificationCallback receives it; treated only
	/// as an opaque handle.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	internal struct AMRecoveryDevice
	{
		private IntPtr handle;
	}
}
