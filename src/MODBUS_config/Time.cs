/*
 * Declares Win32 kernel32 calls that read the local clock or set the system or local clock, each
 * passing one SYSTEMTIME by reference.
 */
using System.Runtime.InteropServices;

namespace MODBUS_config
{
	public class Time
	{
		[DllImport("kernel32.dll")]
		public extern static void GetLocalTime(ref SYSTEMTIME lpSystemTime);
		/// <summary>
		/// SetSystemTime treats the struct as UTC; when it returns false, Marshal.GetLastWin32Error
		/// gives the cause.
		/// </summary>
		[DllImport("kernel32.dll", SetLastError=true)]
		public extern static bool SetSystemTime(ref SYSTEMTIME lpSystemTime);
		[DllImport("kernel32.dll", SetLastError=true)]
		internal extern static bool SetLocalTime(ref SYSTEMTIME lpSystemTime);
		[DllImport("kernel32.dll")]
		public extern static void SetDaylightTime(uint dst);

		/// <summary>
		/// Field order and ushort widths must match the Win32 SYSTEMTIME layout, because the struct
		/// is marshalled field by field in declared order.
		/// </summary>
		public struct SYSTEMTIME 
		{
			public ushort wYear;
			public ushort wMonth;
			public ushort wDayOfWeek;
			public ushort wDay;
			public ushort wHour;
			public ushort wMinute;
			public ushort wSecond;
			public ushort wMilliseconds;
		}
	}
}
