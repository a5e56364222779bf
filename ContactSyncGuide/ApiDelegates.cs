/*
 * Declares cdecl callback signatures for native code: device arrival and removal, recovery-mode
 * devices, and data-transfer progress and completion.
 */
using System.Runtime.InteropServices;

namespace ContactSyncGuide
{
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    internal delegate void DeviceNotificationCallback(ref AMDeviceNotificationCallbackInfo callback_info);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    internal delegate void DeviceRestoreNotificationCallback(ref AMRecoveryDevice callback_info);

    /// <summary>
    /// cancel is passed by ref, so the handler can write a value back to its caller.
    /// </summary>
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    public delegate void DataTransferDelegate(long totalSize, long completeSize, int speed, string file, ref bool cancel);

    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    public delegate void DataTransferCompletedDelegate(bool success,string file,string lastErr);
}
