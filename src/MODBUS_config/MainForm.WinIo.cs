/*
 * Imports the WinIo port functions used by the time tab twice, from a 64-bit and a 32-bit library
 * with the same entry points; callers choose the set by pointer size.
 */
using System;
using System.Runtime.InteropServices;

namespace MODBUS_config
{
	public partial class MainForm
	{
		//WinIo: доступ к портам ввода-вывода (часы реального времени, порты 112/113)
		[DllImport("WinIo64.dll", EntryPoint="InitializeWinIo")]
		private extern static bool InitializeWinIo64();
		/// <summary>
		/// Arguments are port address, value and size in bytes; the time tab passes size 1.
		/// </summary>
		[DllImport("WinIo64.dll", EntryPoint="SetPortVal")]
		private extern static bool SetPortVal64(UInt16 wPortAddr, UInt32 dwPortVal, Byte bSize);
		[DllImport("WinIo64.dll", EntryPoint="GetPortVal")]
		private extern static bool GetPortVal64(UInt16 wPortAddr, ref UInt32 pdwPortVal, Byte bSize);

		[DllImport("WinIo32.dll", EntryPoint="InitializeWinIo")]
		private extern static bool InitializeWinIo32();
		[DllImport("WinIo32.dll", EntryPoint="SetPortVal")]
		private extern static bool SetPortVal32(UInt16 wPortAddr, UInt32 dwPortVal, Byte bSize);
		[DllImport("WinIo32.dll", EntryPoint="GetPortVal")]
		private extern static bool GetPortVal32(UInt16 wPortAddr, ref UInt32 pdwPortVal, Byte bSize);
	}
}
