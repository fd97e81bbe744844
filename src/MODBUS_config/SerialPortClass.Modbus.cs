/*
 * Runs MODBUS RTU requests on the serial port and keeps the devices found on it. Each public read
 * or write builds its request data and passes it to Query. Query frames the data with address,
 * function code and CRC, sends it under a lock on the port, reads the reply to its expected length
 * and checks it, returning failures as codes in Err. SearchDevices scans an address range on a
 * background thread, filling Device and reporting each address through the callbacks. Every
 * exchange can be logged to a shared file that is trimmed to a line limit.
 */
using System;
using System.Collections;
using System.IO;
using System.Threading;

namespace MODBUS_config
{
	/// <summary>
	/// MODBUS RTU master on the port and the devices found on it.
	/// </summary>
	public partial class SerialPortClass
	{
    /// <summary>
    /// Called once per scanned address with the address, the error code (0 when it answered) and a
    /// message that is empty unless set.
    /// </summary>
    public delegate void SearchProgress(int Val, int ErrCode, string ErrMsg);
    public delegate void SearchFinish(SerialPortClass Port);

		#region Fields
    public string Name { get => _PortName; }
    /// <summary>Ожидание ответа, мс (0 - обычное TimeOut)</summary>
    public int ReadTimout;

    public ArrayList Device = new ArrayList();
    public int DevicesCount { get => Device.Count; }

    private Thread SearchThread;
    private bool StopSearching;

    /// <summary>
    /// Shared by all ports: the last log file name used and its line count, which is recounted when
    /// the configured file changes.
    /// </summary>
    private static int LogLines = -1;
    private static string LogName;
		#endregion /* Fields */

    #region Methods
    /// <summary>
    /// Returns a port set to 9600 baud, parity 0, stop bits code 2 and timeout 200, or null if it
    /// cannot be opened; a successful test open is closed again.
    /// </summary>
    public static SerialPortClass CreateSerialPort(string name)
    {
      SerialPortClass P = new SerialPortClass();
      P.PortName = name;
      P.BaudRate = 9600;
      P.Parity = 0;
      P.StopBits = 2;
      P.TimeOut = 200;
      if (!P.OpenPort())
        return null;
      P.Close();
      return P;
    }

    /// <summary>
    /// Stop bits code 0 means one, 1 means one and a half, and any other value means two; the
    /// parity value is cast directly to the .NET Parity enumeration.
    /// </summary>
    public void ReFreshCOMSettings()
    {
      snP.BaudRate = (int)_BaudRate;
      snP.Parity = (System.IO.Ports.Parity)_Parity;
      switch (_StopBits)
      {
        case 0:
          snP.StopBits = System.IO.Ports.StopBits.One;
          break;
        case 1:
          snP.StopBits = System.IO.Ports.StopBits.OnePointFive;
          break;
        default:
          snP.StopBits = System.IO.Ports.StopBits.Two;
          break;
      }
    }

    public DevBaseClass GetDeviceByID(int ID)
    {
      return (ID >= 0 && ID < Device.Count) ? (DevBaseClass)Device[ID] : null;
    }

    /// <summary>
    /// Returns false without starting anything while an earlier search thread is still running; the
    /// background thread does not keep the application alive.
    /// </summary>
    public bool SearchDevices(int From, int To, SearchProgress Progress, SearchFinish Finish)
    {
      if (SearchThread != null && SearchThread.IsAlive)
        return false;
      StopSearching = false;
      SearchThread = new Thread(() => Search(From, To, Progress, Finish));
      SearchThread.IsBackground = true;
      SearchThread.Start();
      return true;
    }

    public bool StopSearch()
    {
      // The flag is checked only between addresses, so the current request still completes.
      StopSearching = true;
      return true;
    }

    private void Search(int From, int To, SearchProgress Progress, SearchFinish Finish)
    {
      try
      {
        // The finally block closes the port and calls Finish on every exit, including the early
        // return when the port fails to open.
        Device.Clear();
        if (!OpenPort())
        {
          Progress(From, 247, "");
          return;
        }
        for (int Addr = From; Addr <= To && !StopSearching; Addr++)
        {
          byte Err = 0;
          // A device is recognised when register 0x0400 (type) and then two registers from 0x00D2
          // (model) both answer. The model words are joined high first, e.g. 0x0001 and 0x0002
          // give 0x00010002.
          ushort[] Type = ReadRegisters03((byte)Addr, 0x0400, 1, ref Err);
          ushort[] Model = (Type == null) ? null : ReadRegisters03((byte)Addr, 0x00D2, 2, ref Err);
          if (Model == null)
          {
            Progress(Addr, Err, "");
            continue;
          }
          Dev_Universal_Class D = Dev_Universal_Class.CreateDevice(this, ((uint)Model[0] << 16) | Model[1], Type[0], (byte)Addr);
          if (D != null)
            Device.Add(D);
          Progress(Addr, 0, (D != null) ? "" : "Обнаружено MODBUS устройство неизвестного типа " + Type[0].ToString() + ".");
        }
      }
      finally
      {
        Close();
        Finish(this);
      }
    }

    /// <summary>
    /// The reply is address, function, byte count, then registers high byte first. Reading 2
    /// registers expects byte count 4; an odd count gives 250, fewer gives 249, more gives 248.
    /// </summary>
    public ushort[] ReadRegisters03(byte Addr, ushort Reg, ushort Count, ref byte Err)
    {
      byte[] rx = Query(Addr, 0x03, new byte[] { (byte)(Reg >> 8), (byte)Reg, (byte)(Count >> 8), (byte)Count }, ref Err);
      if (rx == null)
        return null;
      if ((rx[2] & 1) != 0)
        Err = 250;
      else if (rx[2] < 2 * Count)
        Err = 249;
      else if (rx[2] > 2 * Count)
        Err = 248;
      if (Err != 0)
        return null;

      ushort[] Regs = new ushort[Count];
      for (int i = 0; i < Count; i++)
        Regs[i] = (ushort)((rx[3 + 2 * i] << 8) | rx[4 + 2 * i]);
      return Regs;
    }

    public ushort[] ReadCoils01(byte Addr, ushort Reg, ushort Count, ref byte Err)
    {
      byte[] rx = Query(Addr, 0x01, new byte[] { (byte)(Reg >> 8), (byte)Reg, (byte)(Count >> 8), (byte)Count }, ref Err);
      if (rx == null)
        return null;
      // Coils arrive packed eight per byte, so 10 coils need (10 + 7) / 8 = 2 bytes; coil i is bit
      // i % 8 of data byte i / 8.
      if (rx[2] < (Count + 7) / 8)
        Err = 249;
      else if (rx[2] > (Count + 7) / 8)
        Err = 248;
      if (Err != 0)
        return null;

      ushort[] Coils = new ushort[Count];
      for (int i = 0; i < Count; i++)
        Coils[i] = (ushort)((rx[3 + i / 8] >> (i % 8)) & 1);
      return Coils;
    }

    public bool WriteRegister06(byte Addr, ushort Reg, ushort Value, ref byte Err)
    {
      byte[] tx = { (byte)(Reg >> 8), (byte)Reg, (byte)(Value >> 8), (byte)Value };
      return Answered(Query(Addr, 0x06, tx, ref Err), tx, ref Err);
    }

    public bool WriteRegisters10(byte Addr, ushort Reg, ushort Count, ushort[] Regs, ref byte Err)
    {
      // Data is start register, register count, byte count, then values high byte first, so 3
      // registers take 5 + 6 = 11 bytes.
      byte[] tx = new byte[5 + 2 * Count];
      tx[0] = (byte)(Reg >> 8);
      tx[1] = (byte)Reg;
      tx[2] = (byte)(Count >> 8);
      tx[3] = (byte)Count;
      tx[4] = (byte)(2 * Count);
      for (int i = 0; i < Count; i++)
      {
        tx[5 + 2 * i] = (byte)(Regs[i] >> 8);
        tx[6 + 2 * i] = (byte)Regs[i];
      }
      return Answered(Query(Addr, 0x10, tx, ref Err), tx, ref Err);
    }

    public bool WriteCoils0F(byte Addr, ushort Reg, ushort Count, ushort[] Coils, ref byte Err)
    {
      byte[] tx = new byte[5 + (Count + 7) / 8];
      tx[0] = (byte)(Reg >> 8);
      tx[1] = (byte)Reg;
      tx[2] = (byte)(Count >> 8);
      tx[3] = (byte)Count;
      tx[4] = (byte)((Count + 7) / 8);
      for (int i = 0; i < Count; i++)
        if (Coils[i] != 0)
          tx[5 + i / 8] |= (byte)(1 << (i % 8));
      return Answered(Query(Addr, 0x0F, tx, ref Err), tx, ref Err);
    }

    /// <summary>Ответ на запись повторяет первые 4 байта данных запроса</summary>
    private bool Answered(byte[] rx, byte[] tx, ref byte Err)
    {
      if (rx == null)
        return false;
      // Any difference between the echoed address and count (or value) and the request sets error
      // 248.
      for (int i = 0; i < 4; i++)
        if (rx[2 + i] != tx[i])
          Err = 248;
      return Err == 0;
    }

    /// <summary>Запрос: адрес, функция, данные, CRC; ответ без CRC или null и код ошибки в Err</summary>
    private byte[] Query(byte Addr, byte Func, byte[] Data, ref byte Err)
    {
      // The frame is address, function, data, then CRC low byte first, so 4 data bytes make an
      // 8-byte frame.
      byte[] tx = new byte[Data.Length + 4];
      tx[0] = Addr;
      tx[1] = Func;
      Data.CopyTo(tx, 2);
      ushort crc = CRC16(tx, tx.Length - 2);
      tx[tx.Length - 2] = (byte)crc;
      tx[tx.Length - 1] = (byte)(crc >> 8);

      byte[] rx = new byte[261];
      // len starts at 5, the size of an exception reply. After 3 bytes it is recomputed: 5 for an
      // exception, byte count + 5 for functions 01 and 03, otherwise 8; a byte count of 4 gives 9.
      int n = 0, len = 5;
      lock (snP)
      {
        try
        {
          // Stale input is discarded so the reply is not mixed with earlier bytes.
          snP.DiscardInBuffer();
          snP.Write(tx, 0, tx.Length);
        }
        catch
        {
          Err = 255;
          return null;
        }
        WriteLog(" >> ", tx, tx.Length);

        try
        {
          while (n < len)
          {
            // The first byte may wait ReadTimout when it is set, and the rest use TimeOut. A
            // timeout throws and is swallowed, leaving n at the number of bytes that arrived.
            snP.ReadTimeout = (n == 0 && ReadTimout > 0) ? ReadTimout : TimeOut;
            n += snP.Read(rx, n, len - n);
            if (n >= 3)
              len = ((rx[1] & 0x80) != 0) ? 5 : (Func == 0x01 || Func == 0x03) ? rx[2] + 5 : 8;
          }
        }
        catch
        {
        }
        WriteLog(" << ", rx, n);
      }

      // Checks run in this order: nothing received 254, short reply 248, bad CRC 253, wrong
      // address 252, wrong function 251; an exception reply returns its own exception code.
      if (n == 0)
        Err = 254;
      else if (n < len)
        Err = 248;
      else if (CRC16(rx, n) != 0)
        Err = 253;
      else if (rx[0] != Addr)
        Err = 252;
      else if ((rx[1] & 0x7F) != Func)
        Err = 251;
      else if ((rx[1] & 0x80) != 0)
        Err = rx[2];
      else
      {
        Err = 0;
        return rx;
      }
      return null;
    }

    /// <summary>CRC-16 MODBUS; по всему кадру вместе с CRC дает 0</summary>
    public static ushort CRC16(byte[] Buf, int Len)
    {
      // Starts at 0xFFFF with the reflected polynomial 0xA001. Because the CRC is appended low
      // byte first, running it over a whole valid frame gives 0, which Query uses to check
      // replies.
      ushort crc = 0xFFFF;
      for (int i = 0; i < Len; i++)
      {
        crc ^= Buf[i];
        for (int j = 0; j < 8; j++)
          crc = ((crc & 1) != 0) ? (ushort)((crc >> 1) ^ 0xA001) : (ushort)(crc >> 1);
      }
      return crc;
    }

    private void WriteLog(string Dir, byte[] Buf, int Len)
    {
      if (!Constants.EnableLOG)
        return;
      // Locking on the type serialises log writes from all ports into the one file.
      lock (typeof(SerialPortClass))
      {
        try
        {
          if (LogName != Constants.LOGfile)
          {
            LogName = Constants.LOGfile;
            LogLines = File.Exists(LogName) ? File.ReadAllLines(LogName).Length : 0;
          }
          File.AppendAllText(LogName, DateTime.Now.ToString("dd.MM.yy HH:mm:ss.fff ") + Name + Dir +
            BitConverter.ToString(Buf, 0, Len).Replace('-', ' ') + Environment.NewLine);
          // Once the count passes LOGLength, the file is reread and cut to its last LOGLength
          // lines; any file error is ignored.
          if (++LogLines > Constants.LOGLength)
          {
            string[] Lines = File.ReadAllLines(LogName);
            LogLines = (int)Math.Min(Constants.LOGLength, (uint)Lines.Length);
            string[] Last = new string[LogLines];
            Array.Copy(Lines, Lines.Length - LogLines, Last, 0, LogLines);
            File.WriteAllLines(LogName, Last);
          }
        }
        catch
        {
        }
      }
    }

    /// <summary>Байты pSource[0..Count-1] в шестнадцатеричный текст в порядке памяти</summary>
    public unsafe void HexToStr(byte* pSource, ref string pDest, int Count)
    {
      // Each byte becomes two uppercase hex digits, e.g. 0x12 and 0xAB give "12AB".
      pDest = "";
      for (int i = 0; i < Count; i++)
        pDest += pSource[i].ToString("X2");
    }

    /// <summary>Шестнадцатеричный текст (SrcLen цифр) в байты pDest в порядке памяти, как его пишет HexToStr</summary>
    public unsafe bool StrToHex(byte* pDest, string pSource, int SrcLen, ushort Napr)
    {
      if ((pDest == null) || (pSource == null) || (SrcLen <= 0))
        return false;

      string strHex = pSource;
      if (strHex.ToUpper().StartsWith("0X"))
        strHex = strHex.Remove(0, 2);

      try
      {
        // Pairs are parsed up to SrcLen/2 bytes or the text length, whichever is smaller, so
        // "0x1A2B" with SrcLen 4 gives 0x1A and 0x2B. A trailing odd digit is ignored, and a bad
        // digit returns false.
        for (int i = 0; (i < strHex.Length / 2) && (i < SrcLen / 2); i++)
          pDest[i] = System.Convert.ToByte(strHex.Substring(2 * i, 2), 16);
      }
      catch
      {
        return false;
      }
      return true;
    }
    #endregion
  }
}
