using System;
using System.Runtime.InteropServices;

namespace GsmLink.Comm
{
	// Wraps Serial Comm Win32 API functions
	internal class SerialCommAPI
	{
		/// <summary>
		/// These values are passed straight to kernel32 and must keep the Win32 numbers.
		/// </summary>
		public const UInt32 OPEN_EXISTING = 0x03;
		public const UInt32 GENERIC_READ = 0x80000000;
		public const UInt32 GENERIC_WRITE = 0x40000000;
		/// <summary>
		/// Built from -1 so the value is all ones on both 32-bit and 64-bit processes, matching
		/// what CreateFile returns on failure.
		/// </summary>
		public static readonly IntPtr INVALID_HANDLE_VALUE = new IntPtr(unchecked((Int32)0xFFFFFFFF));
		/// <summary>
		/// Only the two CLEAR flags are used by SerialPort; the ABORT flags would also cancel reads
		/// or writes in progress.
		/// </summary>
		public const UInt32 PURGE_TXABORT = 0x0001;  // Kill the pending/current writes to the comm port.
		public const UInt32 PURGE_RXABORT = 0x0002;  // Kill the pending/current reads to the comm port.
		public const UInt32 PURGE_TXCLEAR = 0x0004;  // Kill the transmit queue if there.
		public const UInt32 PURGE_RXCLEAR = 0x0008;  // Kill the typeahead buffer if there.

		private SerialCommAPI()
		{
		}

		/// <summary>
		/// Field order and widths must match the native COMMTIMEOUTS layout, since the struct is
		/// passed by reference to kernel32.
		/// </summary>
		public struct COMMTIMEOUTS
		{
			public UInt32 ReadIntervalTimeout;
			public UInt32 ReadTotalTimeoutMultiplier;
			public UInt32 ReadTotalTimeoutConstant;
			public UInt32 WriteTotalTimeoutMultiplier;
			public UInt32 WriteTotalTimeoutConstant;
		}

		/// <summary>
		/// Fields are in native DCB order; adding, removing or reordering one shifts every later
		/// field and corrupts the state sent to SetCommState.
		/// </summary>
		public struct DCB
		{ 
			public Int32 DCBlength;
			public Int32 BaudRate;
			/// <summary>
			/// Holds the native bit fields, such as the handshake switches, packed into one 32-bit
			/// value, so single options cannot be set as separate fields here.
			/// </summary>
			public Int32 Flags; /* 32 bits (4 bytes) total - bit fields!!! */
			public Int16 wReserved; /* Not currently used */
			public Int16 XonLim; /* Transmit X-ON threshold */
			public Int16 XoffLim; /* Transmit X-OFF threshold */
			public Byte ByteSize; /* Number of bits/byte, 4-8 */
			public Byte Parity; /* 0 - 4 = None, Odd, Even, Mark or Space */
			public Byte StopBits; /* 0,1,2 = 1, 1.5, 2 */
			public byte XonChar; /* Tx and Rx X-ON character */
			public byte XoffChar; /* Tx and Rx X-OFF character */
			public byte ErrorChar; /* error replacement character */
			public byte EofChar; /* end of input character */
			public byte EvtChar; /* received event character */
			public short wReserved1; /* reserved; do not use */ 
		}

		/// <summary>
		/// CreateFile - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern IntPtr CreateFile(
			string lpFileName, 
			UInt32 dwDesiredAccess,
			UInt32 dwShareMode,
			IntPtr lpSecurityAttributes,
			UInt32 dwCreationDisposition,
			UInt32 dwFlagsAndAttributes,
			IntPtr hTemplateFile);

		/// <summary>
		/// CloseHandle - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool CloseHandle(IntPtr hObject);
		
		/// <summary>
		/// ReadFile - Serial Port Win32 API 
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool ReadFile(IntPtr hFile, byte[] lpBuffer,
		   UInt32 nNumberOfBytesToRead, 
		   out UInt32 lpNumberOfBytesRead,
		   IntPtr lpOverlapped);

		/// <summary>
		/// WriteFile - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool WriteFile(IntPtr hFile, byte[] lpBuffer, 
			UInt32 nNumberOfBytesToWrite, out UInt32 lpNumberOfBytesWritten, 
			IntPtr lpOverlapped);

		/// <summary>
		/// BuildCommDCB - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool BuildCommDCB(string lpDef, ref DCB lpDCB);

		/// <summary>
		/// GetCommState - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool GetCommState(IntPtr hFile, out DCB lpDCB);

		/// <summary>
		/// GetCommTimeouts - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool GetCommTimeouts(IntPtr hFile, out COMMTIMEOUTS lpCommTimeouts);

		/// <summary>
		/// SetCommState - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool SetCommState(IntPtr hFile, ref DCB lpDCB);

		/// <summary>
		/// SetCommTimeouts - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool SetCommTimeouts(IntPtr hFile, ref COMMTIMEOUTS lpCommTimeouts);

		/// <summary>
		/// SetupComm - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool SetupComm(IntPtr hFile, UInt32 dwInQueue, UInt32 dwOutQueue);

		/// <summary>
		/// ClearCommError - Serial Port Win32 API
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern bool ClearCommError(IntPtr hFile, out UInt32 lpErrors, 
			IntPtr lpStat);

		/// <summary>
		/// PurgeComm - Serial Port Win32 API 
		/// </summary> 
		[DllImport("kernel32.dll")]
		public static extern bool PurgeComm(IntPtr hFile, UInt32 dwFlags);
	}
}
