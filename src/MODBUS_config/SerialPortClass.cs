/*
 * Wraps a System.IO.Ports.SerialPort for the device classes. Settings are held in properties until
 * OpenPort applies them and opens the port. Opened records whether the last open succeeded, and
 * DecryptError turns the numeric codes that requests report into text.
 */
using System;
using System.IO.Ports; 

namespace MODBUS_config
{
	/// <summary>
	/// Summary description for SerialPortClass.
	/// </summary>
	public partial class SerialPortClass
	{
		public SerialPortClass()
		{
    snP = new SerialPort();
		}

		#region Fields
    private byte _StopBits;
    private uint _BaudRate;
    private byte _Parity;
    private string _PortName;


    public byte StopBits { get => _StopBits; set => _StopBits = value; }
    public uint BaudRate { get => _BaudRate; set => _BaudRate = value; }
    public byte Parity { get => _Parity; set => _Parity = value; }
    public string PortName { get => _PortName; set => _PortName = value; }

    public bool DevStart;
    public bool Opened;
    /// <summary>
    /// Used as both the read and the write timeout in OpenPort. SerialPort timeouts are in
    /// milliseconds, so a byte limits them to 255 ms.
    /// </summary>
    public byte TimeOut;

    private SerialPort snP;
		#endregion /* Fields */      

    #region Methods
    /// <summary>
    /// Reopens from scratch: an already open port is closed first so that a new name, timeouts and
    /// settings take effect. Opened is set before Open and cleared if it throws, so the return
    /// value and the flag agree.
    /// </summary>
    public bool OpenPort()
    {
      if (snP.IsOpen)
        snP.Close();

      snP.PortName = _PortName;
      snP.ReadTimeout = TimeOut;
      snP.WriteTimeout = TimeOut;
      ReFreshCOMSettings();

      try
      {
        Opened = true;
        snP.Open();
      }
      catch
      {
        Opened = false;
      }

      return Opened;

    }

    /// <summary>
    /// Clears Opened even when the port was already closed.
    /// </summary>
    public void Close()
    {
      if (snP.IsOpen)
        snP.Close();
      Opened = false;
    }

    public bool PortIsOpened()
    {
      return Opened;
    }

    /// <summary>
    /// Codes 1..11 match the standard MODBUS exception codes a slave can return, and 242..255 are
    /// local transport and framing errors. Any other value, including 0, gives the unknown-error
    /// text.
    /// </summary>
    public string DecryptError(byte err)
    {
      string erStr;
      switch (err)
      {
        case 242:
          erStr = "Device busy";
          break;
        case 248:
          erStr = "Garbage in answer";
          break;
        case 249:
          erStr = "Less data in answer than requested";
          break;
        case 250:
          erStr = "Odd count of data bytes in answer";
          break;
        case 251:
          erStr = "Wrong function code in answer";
          break;
        case 252:
          erStr = "Wrong address in answer";
          break;
        case 253:
          erStr = "CRC error in answer";
          break;
        case 254:
          erStr = "No answer";
          break;
        case 255:
          erStr = "Request send error";
          break;
        case 246:
          erStr = " Check device mode!";
          break;
        case 247:
          erStr = "Port not opened";
          break;
        case 1:
          erStr = "Illegal Function code";
          break;
        case 2:
          erStr = "Illegal data address";
          break;
        case 3:
          erStr = "Illegal data value";
          break;
        case 4:
          erStr = "Slave device failure";
          break;
        case 5:
          erStr = "Acknowledge";
          break;
        case 6:
          erStr = "Slave device busy";
          break;
        case 8:
          erStr = "Memory parity error";
          break;
        case 10:
          erStr = "Gateway problem";
          break;
        case 11:
          erStr = "Gatevay path faile";
          break;
        default:
          erStr = "Unknown error code!!!";
          break;
      }
      return erStr;
    }

    /// <summary>
    /// With Napr 0, reads pSource as pairs of hex digits, after an optional 0x prefix, into at most
    /// SrcLen bytes of pDest. For example, "0x1A2B" gives 0x1A and 0x2B, and an odd trailing digit
    /// is ignored. A bad pair returns false after the earlier bytes have already been written. Any
    /// other Napr takes the second branch, which also returns false on any exception.
    /// </summary>
    public bool StrToHex(byte[] pDest, string pSource, int SrcLen, ushort Napr)
    {

      if ((pDest == null) || (pSource == null) || (SrcLen <= 0))
        return false;

      string strHex;
      if (Napr == 0)
      {
        strHex = pSource;
        if (strHex.ToUpper().StartsWith("0X"))
          strHex = strHex.Remove(0, 2);

        try
        {
          for (int i = 0; i < strHex.Length / 2; i++)
          {
            if (i >= SrcLen)
              break;
            pDest[i] = System.Convert.ToByte(strHex.Substring(2 * i, 2), 16);
          }
        }
        catch
        {
          return false;
        }

        return true;

      }
      else 
      {
        strHex = "";
        try
        {
          for (int i = 0; i < SrcLen; i++)
            strHex += String.Format("{0:X02}", pSource[i]);
          System.Convert.FromBase64String(strHex).CopyTo(pDest, 0);
        }
        catch
        {
          return false;
        }

        return true;
      }
    }
    #endregion

  }
}
