/*
 * Represents one MODBUS slave device on a shared SerialPortClass and keeps cached copies of its
 * identity and communication registers, reading or writing them one parameter at a time. Each
 * Read/Write method first makes sure ParentPort is open, then sends a request to the slave at
 * Address through ReadRegisters03, WriteRegister06 or WriteRegisters10. A field is updated only
 * when the device answers successfully. Each method returns an empty string on success, or error
 * text built by ParentPort.DecryptError, with 0xF7 meaning the port could not be opened. Some
 * methods close the port again if they opened it, while others leave it open for the calls that
 * follow. The StrTo* helpers convert text input and report a numeric error code instead of
 * throwing.
 */
using System; 
using System.Collections;

namespace MODBUS_config
{
	/// <summary>
	/// Summary description for DevBaseClass.
	/// </summary>
	public class DevBaseClass
	{
    #region Types
    /// <summary>
    /// Device type codes compared against Type, which TypeRead fills from register 0x0400. Devices
    /// of these three types skip the SHA exchange in WriteSHAcode and use a different baud-rate
    /// register encoding in BAUDRATEWrite and BAUDRATERead.
    /// </summary>
    public const byte TypeURZ1 = 102; //'f'; 
    public const byte TypeURZ2 = 111; //'o'; 
    public const byte TypeURZ3 = 116; //'t'; 
    #endregion

    public DevBaseClass()
    {
      
    }

    /// <summary>
    /// Binds the device to the port that carries all its requests, sets the model number, and sets
    /// the slave address that every Read/Write method sends to.
    /// </summary>
    public DevBaseClass(SerialPortClass ParentPort, int Model, byte Address)
    {
      Name += " " + this.Type.ToString();
      this.ParentPort = ParentPort;
      this.Model = Model;
      this.Address = Address;
    }

    #region Fields 
    public string Name = "Unknown device";
    public SerialPortClass ParentPort;
    public string DevPath;
    public System.Threading.Thread ExchangeThread = null;
    public int Model = 16409;

    /// <summary>
    /// Values read back by AddressRead, BAUDRATERead and PARITYRead for display. Unlike Address,
    /// they are never used to build requests, so reading them does not change where later requests
    /// go.
    /// </summary>
    public byte visAddress;
    public uint visBaudRate;
    public byte visParity;

    public bool StopEx = true;

    public System.Collections.ArrayList LastErrMsg = new System.Collections.ArrayList();
  
    /// <summary>
    /// Cached device registers. Each one is overwritten only after a successful read or write of
    /// its register, so a failed call leaves the previous value in place.
    /// </summary>
    public ushort Type = 0x0000; 
    public int SN = 0x00000000; 
    public uint VER = 0x00000000; 
    public ushort VER_HARD = 0x0000;
    public ushort VER_SOFT = 0x0000;
    
    public ushort PROTOCOL = 0x0000;
    public ushort MODE_INIT = 0x0000;
    public byte psvd_Adjuster_lvl = 0x80; 
    public byte psvd_Debug_lvl = 0x34; 
    public byte psvd_DQC_lvl = 0x1A; 

    /// <summary>
    /// Slave address placed in every request this class sends. AddressWrite replaces it once the
    /// device accepts a new address, so later requests follow the device.
    /// </summary>
    public byte Address = 0x01; 
    public bool Deleted;
    public DateTime DATE = DateTime.Now;
    #endregion /* Fields */ 

    #region Methods
    #region TypeStrConvert
    /// <summary>
    /// Parses a decimal byte and reports an error code instead of throwing. Err is 0 on success, 1
    /// for an empty string, 2 when System.Convert.ToByte throws (for example "abc", "256" or "-1"),
    /// and 3 for null. Every failure returns 0, so callers must check Err to tell a parsed 0 from a
    /// failure.
    /// </summary>
    public byte StrToByte(string val, out byte Err)
    {
      if (val == null)
      {
        Err = 3;
        return 0;
      }

      byte bytRes = 0;

      if (val.Length > 0) 
      {
        try
        {
          bytRes = System.Convert.ToByte(val);
        }
        catch
        {
          Err = 2;
          return 0;
        }

      }
      else
      {
        Err = 1;
        return 0;
      }

      Err = 0;

      return bytRes;

    }

    /// <summary>
    /// Uses the same error scheme as StrToByte for a 32-bit integer; "2147483648" overflows Int32
    /// and gives Err 2.
    /// </summary>
    public int StrToInt(string val, out byte Err)
    { 
      if (val == null)
      {
        Err = 3;
        return 0;
      }

      int intRes = 0;

      if (val.Length > 0) 
      {
        try
        {
          intRes = System.Convert.ToInt32(val);
        }
        catch
        {
          Err = 2;
          return 0;
        }
      }
      else
      {
        Err = 1;
        return 0;
      }

      Err = 0;

      return intRes;

    }

    public double StrToFloat(string val, out byte Err)
    {
      double fltRes = 0;

      if (val == null) 
      {
        Err = 3;
        return 0;
      }

      if (val.Length > 0)
      {
        try
        {
          fltRes = System.Convert.ToDouble(val);
        }
        catch
        {
          Err = 2;
          return 0;
        }
      }
      else
      {
        Err = 1;
        return 0;
      }

      Err = 0;

      return fltRes;

    }
    
    /// <summary>
    /// Uses the same error scheme for a date. Every failure returns 1 January of year 1 rather than
    /// 0, and parsing follows the current culture's date formats.
    /// </summary>
    public DateTime StrToDateTime(string val, out byte Err)
    {
      DateTime DateRes = new DateTime(1, 1, 1);

      if (val == null)
      {
        Err = 3;
        return DateRes;
      }

      if (val.Length > 0)
      {
        try
        {
          DateRes = System.Convert.ToDateTime(val);
        }
        catch
        {
          Err = 2;
          return DateRes;
        }
      }
      else
      {
        Err = 1;
        return DateRes;
      }

      Err = 0;

      return DateRes;

    }
    #endregion
    #region Sensitive Parameters
    /// <summary>
    /// Writes a new slave address to register 0x0408 with a single-register write sent to the
    /// current Address. The port is left open afterwards.
    /// </summary>
    public string AddressWrite(byte Addr)
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] Address_buf={Addr};

        			

        //Если 32.код 6 по MODBUS
        if (ParentPort.WriteRegister06(this.Address, 0x0408, Address_buf[0], ref rxErr) || (rxErr == 0xFC))
        {
          // Success also covers rxErr 0xFC, which DecryptError names a wrong address in the
          // answer. After the change, Address must follow Addr, or every later request would still
          // go to the old address.
          this.Address = Addr;
          return "";
        }
        else
        {
          return "Address - " + ParentPort.DecryptError(rxErr);
        }

      }
      else
        return ParentPort.DecryptError(0xF7);
    }
    /// <summary>
    /// Reads register 0x0408 into visAddress. It remembers whether it opened the port and closes it
    /// only in that case, before decoding, so a port the caller already held open stays open.
    /// </summary>
    public string AddressRead()
    {
      bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (!ParentPort.Opened)
        return ParentPort.DecryptError(0xF7);

      byte rxErr = 0;
      ushort[] Address_buf = ParentPort.ReadRegisters03(this.Address, 0x0408, 1, ref rxErr);

      if (OpenNow)
        ParentPort.Close();

      if (Address_buf != null)
      {
        if (Address_buf.Length > 0)
          this.visAddress = (byte)Address_buf[0];
        else
          return "Address read - " + ParentPort.DecryptError(rxErr);

      }
      return "";

    }

    /// <summary>
    /// Writes the baud-rate code to register 0x0409. Codes 2..9 stand for 1200..115200 baud.
    /// Devices other than the three TypeURZ types store the code plus one, so baudrate 5 is written
    /// as 6 for them and stays 5 for a TypeURZ device.
    /// </summary>
    public string BAUDRATEWrite(byte baudrate)
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();


      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] BaudRate_buf = {(ushort)(baudrate + 1)};

        if(this.Type == TypeURZ1 || this.Type == TypeURZ2 || this.Type == TypeURZ3)
          BaudRate_buf[0]--;

        if (ParentPort.WriteRegisters10(this.Address, 0x0409, 1, BaudRate_buf, ref rxErr))
        {
          // The host port follows the new rate only when MODE_INIT is 0; it is re-applied through
          // ReFreshCOMSettings so the next request goes out at the new speed. A code outside 2..9
          // leaves BaudRate unchanged but still refreshes the settings.
          if (this.MODE_INIT == 0x0000)
          {
            switch (baudrate)
            {
              case 0x02:
                ParentPort.BaudRate = 1200;
                break;
              case 0x03:
                ParentPort.BaudRate = 2400;
                break;
              case 0x04:
                ParentPort.BaudRate = 4800;
                break;
              case 0x05:
                ParentPort.BaudRate = 9600;
                break;
              case 0x06:
                ParentPort.BaudRate = 19200;
                break;
              case 0x07:
                ParentPort.BaudRate = 38400;
                break;
              case 0x08:
                ParentPort.BaudRate = 57600;
                break;
              case 0x09:
                ParentPort.BaudRate = 115200;
                break;
            }
            ParentPort.ReFreshCOMSettings();
            
          }
          return "";
        }
        else
          return "Baudrate - " + ParentPort.DecryptError(rxErr);

      }
      else
        return ParentPort.DecryptError(0xF7);
    }

    /// <summary>
    /// Reads register 0x0409 and turns the stored code back into a bit rate in visBaudRate, undoing
    /// the plus-one offset for non-TypeURZ devices. For example, a raw 6 from such a device becomes
    /// code 5, which is 9600. An unknown code leaves visBaudRate as it was.
    /// </summary>
    public string BAUDRATERead()
    {
      bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (!ParentPort.Opened)
        return ParentPort.DecryptError(0xF7);


      byte rxErr = 0;
      ushort[] BaudRate_buf = ParentPort.ReadRegisters03(this.Address, 0x0409, 1, ref rxErr);

      if (OpenNow)
        ParentPort.Close();


      if (BaudRate_buf != null)
      {
        if (BaudRate_buf.Length > 0)
        {
          ushort val = BaudRate_buf[0];

          if(this.Type != TypeURZ1 && this.Type != TypeURZ2 && this.Type != TypeURZ3)
        	  val = (ushort)(val-1);

          switch (val)
          {
            case 0x02:
              this.visBaudRate = 1200;
              break;
            case 0x03:
              this.visBaudRate = 2400;
              break;
            case 0x04:
              this.visBaudRate = 4800;
              break;
            case 0x05:
              this.visBaudRate = 9600;
              break;
            case 0x06:
              this.visBaudRate = 19200;
              break;
            case 0x07:
              this.visBaudRate = 38400;
              break;
            case 0x08:
              this.visBaudRate = 57600;
              break;
            case 0x09:
              this.visBaudRate = 115200;
              break;
          }
        
        }
        else
          return "BaudRate read - " + ParentPort.DecryptError(rxErr);

      }

      return "";
    }

    /// <summary>
    /// Writes the parity value to register 0x040A. On success it copies the same value to the host
    /// port and re-applies the port settings unconditionally, unlike BAUDRATEWrite, which depends
    /// on MODE_INIT. The port stays open.
    /// </summary>
    public string PARITYWrite(byte parity)
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] Parity_buf = {parity};

        if (ParentPort.WriteRegisters10(this.Address, 0x040A, 1, Parity_buf, ref rxErr))
        {
          ParentPort.Parity = parity;
          ParentPort.ReFreshCOMSettings();
          return "";
        }


        return "PARITYWrite - " + ParentPort.DecryptError(rxErr);
      }
      else
        return ParentPort.DecryptError(0xF7);

    }

    /// <summary>
    /// Reads register 0x040A into visParity and closes the port afterwards only if this call opened
    /// it.
    /// </summary>
    public string PARITYRead()
    {
      bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (!ParentPort.Opened)
        return ParentPort.DecryptError(0xF7);

      byte rxErr = 0;
      ushort[] Parity_buf = ParentPort.ReadRegisters03(this.Address, 0x040A, 1, ref rxErr);


      if (OpenNow)
        ParentPort.Close();

      if (Parity_buf != null)
      {
        if (Parity_buf.Length > 0)
          this.visParity = (byte)Parity_buf[0];
        else
          return "Parity read - " + ParentPort.DecryptError(rxErr);
      }
      return "";
    }

    /// <summary>
    /// Reads the device type from register 0x0400. A null reply is an error, while an empty one
    /// returns success without changing Type. The port is left open.
    /// </summary>
    public string TypeRead()
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] Type_buf = ParentPort.ReadRegisters03(this.Address, 0x0400, 1, ref rxErr);

        if (Type_buf != null)
        {
          if (Type_buf.Length > 0)
            this.Type = Type_buf[0];
        }
        else
          return "Type - " + ParentPort.DecryptError(rxErr);

        return "";
      }
      else
        return ParentPort.DecryptError(0xF7);
    }

    /// <summary>
    /// Reads two registers from 0x0401 and joins them high word first, so 0x0001 and 0x2345 give SN
    /// 0x00012345. Fewer than two values leave SN unchanged.
    /// </summary>
    public string SNRead()
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] SN_buf = ParentPort.ReadRegisters03(this.Address, 0x0401, 2, ref rxErr);

        if (SN_buf != null)
        {
          if (SN_buf.Length > 1)
            this.SN = ((int)SN_buf[0] << 16) | (int)SN_buf[1];
        }
        else
          return "SerialNumber - " + ParentPort.DecryptError(rxErr);

        return "";
      }
      else
        return ParentPort.DecryptError(0xF7);
    }

    /// <summary>
    /// Writes SN as two registers at 0x0401, in the same high-word-first order that SNRead expects.
    /// </summary>
    public string SNWrite(int Val)
    {
      bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        unsafe
        {
          ushort[] ushortBuf = new ushort[2];

          int intValue = Val; 
                    
          // The pointer walks the int's memory in 16-bit halves. On a little-endian machine the
          // first half is the low word, so Val 0x00012345 gives ushortBuf[1] = 0x2345 and
          // ushortBuf[0] = 0x0001.
          ushort* ptr = (ushort*)&intValue;
                    
          ushortBuf[1] = *ptr;
          ptr++;
          ushortBuf[0] = *ptr;

          bool writeOK = ParentPort.WriteRegisters10(this.Address, 0x0401, 2, ushortBuf, ref rxErr);

          // The port is closed before the result is checked, so both the success and failure paths
          // release a port this call opened.
          if(OpenNow)
            ParentPort.Close();

          if (writeOK) 
          {
            this.SN = Val;
            return "";
          }

          return "SerialNumber - " + ParentPort.DecryptError(rxErr);
        }
      }
      else
        return ParentPort.DecryptError(0xF7);
    }

    /// <summary>
    /// Reads two registers at 0x00D4 into VER, high word first as in SNRead, and leaves the port
    /// open.
    /// </summary>
    public string VERRead()
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (!ParentPort.Opened)
        return ParentPort.DecryptError(0xF7);

      byte rxErr = 0;
      ushort[] VER_buf = ParentPort.ReadRegisters03(this.Address, 0x00D4, 2, ref rxErr);

      if (VER_buf != null)
      {
        if (VER_buf.Length > 1)
          this.VER = ((uint)VER_buf[0] << 16) | (uint)VER_buf[1];
      }
      else
        return "VER - " + ParentPort.DecryptError(rxErr);

      return "";
    }

    /// <summary>
    /// Turns a string of up to 8 characters into two 16-bit words and writes them to registers
    /// 0x00D4. The text is left-padded with '0' and cut to its first 8 characters, so "12" becomes
    /// "00000012" and a 10-character string loses its last two characters. Padding happens before
    /// the port is touched.
    /// </summary>
    public string VERWrite(string strVer)
    {
      string strTEK = strVer;
      ushort res = 0x0000;

      while(strTEK.Length < 8)
        strTEK = strTEK.Insert(0, "0");

      if(strTEK.Length>8)
        strTEK = strTEK.Substring(0, 8);

      bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (!ParentPort.Opened)
        return ParentPort.DecryptError(0xF7);

      byte rxErr = 0;
      ushort[] VER_buf = new ushort[2];

      // After the padding above, the length is always 8 here. The first four characters become
      // VER_buf[1] and the last four VER_buf[0]. Each conversion failure closes a port this call
      // opened before returning.
      if (strTEK.Length == 8)
      {
        unsafe
        {
          if (!ParentPort.StrToHex((byte*)&res, strTEK.Substring(0, 4), 4, 1))
          {
            if (OpenNow)
              ParentPort.Close();

            return "StrToHex Error!!!";
          }

          VER_buf[1] = res;
        }

        unsafe
        {
          if (!ParentPort.StrToHex((byte*)&res, strTEK.Substring(4, 4), 4, 1))
          {
            if (OpenNow)
              ParentPort.Close();
            return "StrToHex Error!!!";
          }

          VER_buf[0] = res;
        }
      }

      if (ParentPort.WriteRegisters10(this.Address, 0x00D4, 2, VER_buf, ref rxErr))
      {
        if (OpenNow)
          ParentPort.Close();

        // VER is rebuilt from the written buffer with VER_buf[0] as the high word, the same layout
        // VERRead decodes.
        this.VER = ((uint)VER_buf[0] << 16) | (uint)VER_buf[1];
        return "";
      }

      if (OpenNow)
        ParentPort.Close();

      return "VERSIONWrite - " + ParentPort.DecryptError(rxErr);
    }

    /// <summary>
    /// Reads one register at 0x0403 into VER_HARD. An empty reply leaves the field unchanged, and
    /// the port stays open.
    /// </summary>
    public string VER_HARDRead()
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] VER_HARD_buf = ParentPort.ReadRegisters03(this.Address, 0x0403, 1, ref rxErr);

        if (VER_HARD_buf != null)
        {
          if (VER_HARD_buf.Length > 0)
            this.VER_HARD = VER_HARD_buf[0];
        }
        else
          return "VER_HARD - " + ParentPort.DecryptError(rxErr);

        return "";
      }
      else
        return ParentPort.DecryptError(0xF7);
    }

    /// <summary>
    /// Reads one register at 0x0404 into VER_SOFT, with the same empty-reply and open-port
    /// behaviour as VER_HARDRead.
    /// </summary>
    public string VER_SOFTRead()
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] VER_SOFT_buf = ParentPort.ReadRegisters03(this.Address, 0x0404, 1, ref rxErr);

        if (VER_SOFT_buf != null)
        {
          if (VER_SOFT_buf.Length > 0)
            this.VER_SOFT = VER_SOFT_buf[0];
        }
        else
          return "VER_SOFT - " + ParentPort.DecryptError(rxErr);

        return "";
      }
      else
        return ParentPort.DecryptError(0xF7);
    }

    /// <summary>
    /// Reads three registers from 0x0405 holding day, month and year minus 2000, so registers 15,
    /// 6, 24 give 15 June 2024. Fewer than three values leave DATE unchanged.
    /// </summary>
    public string DATERead()
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] DATE_buf = ParentPort.ReadRegisters03(this.Address, 0x0405, 3, ref rxErr);

        if (DATE_buf != null)
        {
          try
          {
            if (DATE_buf.Length > 2)
              this.DATE = new DateTime(DATE_buf[2] + 2000, DATE_buf[1], DATE_buf[0]);
          }
          catch
          {
            // Values that do not form a real date make the DateTime constructor throw. The Russian
            // message says the device holds an incorrect date and lists it as year.month.day.
            return "DATE - " + "В приборе установлена некорректная дата " + DATE_buf[2] +
              "." + DATE_buf[1] + "." + DATE_buf[0];
          }
        }
        else
          return "DATE - " + ParentPort.DecryptError(rxErr);

        return "";
      }
      else
        return ParentPort.DecryptError(0xF7);
    }

    /// <summary>
    /// Writes Val as day, month and year minus 2000 to three registers at 0x0405, the layout
    /// DATERead decodes. It closes a port this call opened before checking the result.
    /// </summary>
    public string DATEWrite(DateTime Val)
    {
      bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (ParentPort.Opened)
      {
        byte rxErr = 0;

        ushort[] DATE_buf = 
        { 
          (ushort)Val.Day,
          (ushort)Val.Month,
          (ushort)(Val.Year - 2000)
        };

        bool writeOK = ParentPort.WriteRegisters10(this.Address, 0x0405, 3, DATE_buf, ref rxErr);

        if(OpenNow)
          ParentPort.Close();

        if (writeOK)
        {
          this.DATE = Val;
          return "";
        }
        return "DATE - " + ParentPort.DecryptError(rxErr);
      }
      else
        return ParentPort.DecryptError(0xF7);
    }

    /// <summary>
    /// Reads one register at 0x040B into PROTOCOL and leaves the port open.
    /// </summary>
    public string PROTOCOLRead()
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (ParentPort.Opened)
      {
        byte rxErr = 0;
        ushort[] PROTOCOL_buf = ParentPort.ReadRegisters03(this.Address, 0x040B, 1, ref rxErr);

        if (PROTOCOL_buf != null)
        {
          if (PROTOCOL_buf.Length > 0)
            this.PROTOCOL = PROTOCOL_buf[0];
        }
        else
          return "PROTOCOL - " + ParentPort.DecryptError(rxErr);

        return "";
      }
      else
        return ParentPort.DecryptError(0xF7);

    }

    /// <summary>
    /// Writes one register at 0x040B and caches the value only after the device accepts it.
    /// </summary>
    public string PROTOCOLWrite(byte protocol)
    {
      if (!ParentPort.Opened)
        ParentPort.OpenPort();

      if (!ParentPort.Opened)
        return ParentPort.DecryptError(0xF7);

      byte rxErr = 0;
      ushort[] PROTOCOL_buf = {protocol};


      if (ParentPort.WriteRegisters10(this.Address, 0x040B, 1, PROTOCOL_buf, ref rxErr))
      {
        this.PROTOCOL = protocol;
        return "";
      }
      return "ProtocolWrite - " + ParentPort.DecryptError(rxErr);

    }

    /// <summary>
    /// Uses the same string-to-two-words conversion as VERWrite, written to registers 0x00D2. On
    /// success, Model is rebuilt high word first from VER_buf[0] and VER_buf[1].
    /// </summary>
    public string ModelWrite(string strVer)
    {
      string strTEK = strVer;
      ushort res = 0x0000;

      while(strTEK.Length < 8)
        strTEK = strTEK.Insert(0, "0");
      
      if(strTEK.Length>8)
        strTEK = strTEK.Substring(0, 8);


      bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (!ParentPort.Opened)
        return ParentPort.DecryptError(0xF7);

      byte rxErr = 0;
      ushort[] VER_buf = new ushort[2];

      if (strTEK.Length == 8)
      {
        unsafe
        {
          if (!ParentPort.StrToHex((byte*)&res, strTEK.Substring(0, 4), 4, 1))
          {
            if (OpenNow)
              ParentPort.Close();

            return "StrToHex Error!!!";
          }
          
          VER_buf[1] = res;
        }

        unsafe
        {
          if (!ParentPort.StrToHex((byte*)&res, strTEK.Substring(4, 4), 4, 1))
          {
            if(OpenNow)
              ParentPort.Close();

            return "StrToHex Error!!!";
          }

          VER_buf[0] = res;
        }
      }

      if (ParentPort.WriteRegisters10(this.Address, 0x00D2, 2, VER_buf, ref rxErr))
      {
        if(OpenNow)
          ParentPort.Close();

        this.Model = ((int)VER_buf[0] << 16) | (int)VER_buf[1];
        return "";
      }

      if(OpenNow)
        ParentPort.Close();

      return "MODELWrite - " + ParentPort.DecryptError(rxErr);
    }

    /// <summary>
    /// Reads register 0x0419 into MODE_INIT, which BAUDRATEWrite checks before retuning the host
    /// port. The port is closed only if this call opened it.
    /// </summary>
    public string MODE_INITRead()
    {
      bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (!ParentPort.Opened)
        return ParentPort.DecryptError(0xF7);

      byte rxErr = 0;
      ushort[] MODE_buf = ParentPort.ReadRegisters03(this.Address, 0x0419, 1, ref rxErr);

      if (OpenNow)
        ParentPort.Close();

      if (MODE_buf != null)
      {
        if (MODE_buf.Length > 0)
          this.MODE_INIT = MODE_buf[0];
        else
          return "MODE_INIT read - " + ParentPort.DecryptError(rxErr);

      }
      return "";

    }

    /// <summary>
    /// Answers a challenge held in 11 registers at 0xFFB0. It reads them, hashes them with SHA-1
    /// together with level and password, and writes the reordered digest plus level back to the
    /// same registers. The three TypeURZ types skip all of this and get an empty string.
    /// </summary>
    public string WriteSHAcode(byte level, byte[] password)
    {
		if(this.Type == TypeURZ1 || this.Type == TypeURZ2 || this.Type == TypeURZ3)
				return "";
	
       bool OpenNow = false;

      if (!ParentPort.Opened)
      {
        ParentPort.OpenPort();
        OpenNow = true;
      }

      if (ParentPort.Opened)
      {
        try
        {
          byte rxErr = 0;
          ushort[] SHA_buf = ParentPort.ReadRegisters03(this.Address, 0xFFB0, 11, ref rxErr);

          if (SHA_buf != null)
          {
            // With 10 or fewer values, the block below is skipped and the method returns an empty
            // string without writing.
            if (SHA_buf.Length > 10)
            {
              // The 22 received bytes are packed into 21 in reverse order, each register's high
              // byte before its low byte. Register 0 fills [20] and [19], register 10's high byte
              // lands in [0], and its low byte is dropped once i falls below zero.
              byte[] MessageArray = new byte[21];
              int i = 20;

              foreach (ushort item in SHA_buf)
              {
                MessageArray[i--] = (byte)(item >> 8);
                if (i >= 0)
                  MessageArray[i--] = (byte)(item & 0x00FF);
              }

              // The hash input is the 21 challenge bytes, then the single level byte, then
              // password, in that order. Any nonzero status from the SHA1 routines returns error
              // text.
              MyCrypting.SHA1.SHA1Context c = new MyCrypting.SHA1.SHA1Context();
              // SHA1Result fills only the first 20 bytes; index 20 is set to level below.
              byte[] digest = new byte[21];

              if (MyCrypting.SHA1.SHA1Reset(ref c) != 0)
                return "SHA1Reset Error";

              if (MyCrypting.SHA1.SHA1Input(ref c, MessageArray) != 0)
                return "SHA1Input Error";

              byte[] buf = { level };

              if (MyCrypting.SHA1.SHA1Input(ref c, buf) != 0)
                return "SHA1Input Error";

              if (MyCrypting.SHA1.SHA1Input(ref c, password) != 0)
                return "SHA1Input Error";

              if (MyCrypting.SHA1.SHA1Result(ref c, ref digest) != 0)
                return "SHA1Result Error";

              byte[] Data = new byte[digest.Length];
              digest.CopyTo(Data, 0);

              // The five 4-byte words of the digest are put in reverse word order while each word
              // keeps its byte order, so bytes 16..19 move to 0..3 and bytes 0..3 move to 16..19.
              i = 0;
              for (int j = 4; j >= 0; j--)
              {
                digest[i++] = Data[4 * j];
                digest[i++] = Data[4 * j + 1];
                digest[i++] = Data[4 * j + 2];
                digest[i++] = Data[4 * j + 3];
              }

              digest[20] = level;

              // The 21 bytes go out high byte first in 11 registers. The last register carries
              // level in its high byte and 0 in its low byte.
              ushort[] TX_Buiffer = new ushort[11];

              i = 0;
              ushort TEK = 0;
              for (int j = 0; j < TX_Buiffer.Length; j++)
              {
                TEK = digest[i++];
                TEK <<= 8;
                if (i < 21)
                  TEK |= digest[i++];
                TX_Buiffer[j] = TEK;
              }

              if (!ParentPort.WriteRegisters10(this.Address, 0xFFB0, 11, TX_Buiffer, ref rxErr))
                return "WriteSHA1 - " + ParentPort.DecryptError(rxErr);
            }
          }
          else
            return "SHA read - " + ParentPort.DecryptError(rxErr);

          return "";
        }
        finally
        {
          // Runs on every return inside try, including the SHA error returns, so a port this call
          // opened is always closed.
          if (OpenNow)
            ParentPort.Close();
        }
      }
      else
        return ParentPort.DecryptError(0xF7);
    }
    #endregion /* Sensitive Parameters */ 
    #endregion /* Methods */ 

  }
}
