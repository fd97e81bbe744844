/* Stand-in for the WinIo driver library (WinIo64.dll / WinIo32.dll) that MODBUS_config's
   time page uses to read the PC's hardware clock through I/O ports 112/113. This machine
   gives no port access: the driver starts, a port write is taken, and every port read fails,
   so the page goes on without setting the PC clock from the hardware clock.
   Build: gcc -shared -fPIC -o <out> stubs/WinIo/winio.c */

int InitializeWinIo(void)
{
	return 1;
}

int SetPortVal(unsigned short wPortAddr, unsigned int dwPortVal, unsigned char bSize)
{
	return 1;
}

int GetPortVal(unsigned short wPortAddr, unsigned int *pdwPortVal, unsigned char bSize)
{
	return 0;
}
