/*
 * Declares kernel32 entry points and Win32 constants for opening an existing device or file and
 * doing overlapped reads and writes on it. The usual sequence is to open with CreateFile using
 * FILE_FLAG_OVERLAPPED, create an event with CreateEvent, and start ReadFile or WriteFile. Then
 * wait on the event with WaitForSingleObject, collect the byte count with GetOverlappedResult, or
 * call CancelIo on timeout. The class holds no state; every member is a constant or an extern
 * declaration.
 */
namespace DaldeTia.Com
{
    using Microsoft.Win32.SafeHandles;
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    internal sealed class FileIO
    {
        internal const int FILE_FLAG_OVERLAPPED = 0x40000000;
        internal const int FILE_SHARE_READ = 1;
        internal const int FILE_SHARE_WRITE = 2;
        internal const uint GENERIC_READ = 0x80000000;
        internal const uint GENERIC_WRITE = 0x40000000;
        internal const int INVALID_HANDLE_VALUE = -1;
        internal const int OPEN_EXISTING = 3;
        /// <summary>
        /// WaitForSingleObject returns WAIT_OBJECT_0 when the event is signalled and WAIT_TIMEOUT
        /// when the interval lapses first.
        /// </summary>
        internal const int WAIT_TIMEOUT = 0x102;
        internal const int WAIT_OBJECT_0 = 0x0;
        /// <summary>
        /// On an overlapped handle, a false return from ReadFile or WriteFile with this last error
        /// means the operation started rather than failed.
        /// </summary>
        internal const int ERROR_IO_PENDING = 997;
        internal const int ERROR_DEVICE_NOT_CONNECTED = 0x48F;

        [DllImport("kernel32.dll", SetLastError=true)]
        internal static extern int CancelIo(SafeFileHandle hFile);
        [DllImport("kernel32.dll", CharSet=CharSet.Auto, SetLastError=true)]
        internal static extern IntPtr CreateEvent(IntPtr SecurityAttributes, bool bManualReset, bool bInitialState, string lpName);
        [DllImport("kernel32.dll", CharSet=CharSet.Auto, SetLastError=true)]
        internal static extern SafeFileHandle CreateFile(string lpFileName, uint dwDesiredAccess, int dwShareMode, IntPtr lpSecurityAttributes, int dwCreationDisposition, int dwFlagsAndAttributes, int hTemplateFile);
        [DllImport("kernel32.dll", CharSet=CharSet.Auto, SetLastError=true)]
        internal static extern bool GetOverlappedResult(SafeFileHandle hFile, IntPtr lpOverlapped, ref int lpNumberOfBytesTransferred, bool bWait);
        /// <summary>
        /// Buffer and OVERLAPPED are raw pointers, so that memory must stay valid until the
        /// operation completes or is cancelled.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError=true)]
        internal static extern bool ReadFile(SafeFileHandle hFile, IntPtr lpBuffer, int nNumberOfBytesToRead, ref int lpNumberOfBytesRead, IntPtr lpOverlapped);
        [DllImport("kernel32.dll", SetLastError=true)]
        internal static extern int WaitForSingleObject(IntPtr hHandle, int dwMilliseconds);
        [DllImport("kernel32.dll", SetLastError=true)]
        internal static extern bool WriteFile(SafeFileHandle hFile, byte[] lpBuffer, int nNumberOfBytesToWrite, ref int lpNumberOfBytesWritten, IntPtr lpOverlapped);

        /// <summary>
        /// Takes a raw handle, suited to the event from CreateEvent; file handles close through
        /// SafeFileHandle instead.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError=true)]
        internal static extern bool CloseHandle(IntPtr hHandle);

        [StructLayout(LayoutKind.Sequential)]
        internal class SECURITY_ATTRIBUTES
        {
            internal int nLength;
            internal int lpSecurityDescriptor;
            internal int bInheritHandle;
        }
    }
}
