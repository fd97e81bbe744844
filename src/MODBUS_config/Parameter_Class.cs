/*
 * Models one device parameter kept in Modbus registers or coils, converting between its typed
 * value (float, ushort, short, string, list choice, bool or a single bit) and raw 16-bit words,
 * and optionally appending each read value to a chart series. Reads and writes go through the
 * owning Dev_Universal_Class and its port. A parameter with cluster members moves the whole block
 * in one request: writes pack values with SetData from the last member back to the head, and reads
 * unpack with GetData from the head forward, so each parameter takes its words from the front of
 * the array. On the wire a value is the typed value minus AddedValue plus NegateValue, and reads
 * apply the reverse. Write paths first send the Security pass code, and bit types read the
 * register, change one bit and write it back.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.IO;
using System.Drawing;
using C1.Win.C1Chart;
using C1.C1Excel;

namespace MODBUS_config
{
	//Класс параметра устройства.
	public class Parameter_Class
	{
		#region Описание типов и форматов параметров
		/// <summary>
		/// Values run in declaration order from 0 for None to 22 for bit16. Sshort is pinned to 23,
		/// the next free value, and ExchangeSwitch to 200. The read and write switches map
		/// bit1..bit16 to the masks 1 through 32768.
		/// </summary>
		public enum ParType: byte
		{
			None = 0,
			Float,
			Ushort,
			List,
			String,
			Bool,
			GoGoBtn,
			bit1,
			bit2,
			bit3,
			bit4,
			bit5,
			bit6,
			bit7,
			bit8,
			bit9,
			bit10,
			bit11,
			bit12,
			bit13,
			bit14,
			bit15,
			bit16,
			ExchangeSwitch = 200,
			Sshort=23,
		}
		/// <summary>
		/// Chooses which pass code, if any, WriteParam and InvalidateParam send through the
		/// device's WriteSHAcode before writing.
		/// </summary>
		public enum SecurityEnum: byte
		{
			None = 0,
			OTK = 1,
			Adjuster = 2,
		}
		/// <summary>
		/// Only Cmd0310 (read 03 / write 10) and Cmd010F (read coils 01 / write coils 0F) are acted
		/// on in this class. The numeric values are enum indices, not function codes.
		/// </summary>
		public enum CommandType: byte
		{
			Cmd0310 = 0,
			Cmd04 = 1,
			Cmd02 = 0x02,
			Cmd010F = 0x03
		}
		#endregion описание типов и форматов параметров

		#region переменные
		public bool AfterRefresh = false;
		/// <summary>
		/// Parameters that follow this one in the same register block. They are read and written
		/// together with it through ClasterParCount, SetData and GetData.
		/// </summary>
		public ArrayList Claster = new ArrayList();
		/// <summary>
		/// Index into Constants.ColorList. It is kept within range by Set_color.
		/// </summary>
		public byte color = 8;
		/// <summary>
		/// Read values get AddedValue added and NegateValue subtracted, and writes do the reverse.
		/// With AddedValue 100, a value of 150 travels as 50.
		/// </summary>
		public ushort AddedValue = 0;
		public ushort NegateValue = 0;
		public bool Exchangeable = false;
		public bool BoolVal = true;
		public CommandType RWcommand = CommandType.Cmd0310;
		public ushort BtnValue = 1;
		public bool ExEnabled = true;
		public float FloatVal = 0;
		public bool GraphExchangeable = false;
		/// <summary>
		/// Maximum number of chart points kept. The oldest points are dropped beyond it, and a
		/// value of 1 or less stops recording.
		/// </summary>
		public int GraphPointCount = 0x10000;
		public bool GrEnabled = true;
		public Button GoGoBtn = null;
		/// <summary>
		/// Marks a member of another parameter's cluster. Its own ReadParam does nothing, and its
		/// writes look for the block head by StartReg.
		/// </summary>
		public bool Grupped = false;
		/// <summary>
		/// When set, reads put a hex text form of the value into StringVal, and WriteParam accepts
		/// a string and parses it back.
		/// </summary>
		public bool HEXedited = false;
		public bool ReadOnly = false;
		public bool RefreshOne = false;
		public ArrayList RefreshablePar = new ArrayList();
		public Dev_Universal_Class ParentDevice = null;
		public SecurityEnum Security = SecurityEnum.None;
		public ChartDataSeries Serie = new ChartDataSeries();
		public ushort StartReg = 0;
		public ArrayList strList = new ArrayList();
		public string strListLine = "";
		public ParType Type = ParType.None;
		public ushort UshortVal = 0;
		public short SshortVal = 0;
		public bool Wait = false;
		public string ListFileName = "1";
		public string Name = "Param";
		public string ShortName = "Param";
		public string FullName = "Параметр (Param)";
		public string StringVal = "";
		/// <summary>
		/// Width in bits when several values share one register. 0 means the value occupies whole
		/// registers.
		/// </summary>
		public ushort bitsCount = 0;
		#endregion переменные

		/// <summary>
		/// Pairs a numeric list code with its display text, as loaded from the list spreadsheet.
		/// </summary>
		public class ListPoint_Class
		{
			public ushort ID;
			public string ValStr = "";
			public ListPoint_Class(ushort ID, string ValStr)
			{
				this.ID = ID;
				this.ValStr = ValStr;
			}

		}

		#region конструктор
		//конструктор параметра
		public Parameter_Class(Dev_Universal_Class ParentDevice, string FullName, string ShortName, ParType Type, ushort StartReg, string ListFileName)
		{
			// Receives the out value of StrToInt, which is not used further.
			byte i = 0;
			string strAdd = "";
			ushort code = 0;

			this.ParentDevice = ParentDevice;
			this.ShortName = ShortName;
			this.FullName = FullName;
			// Only List parameters keep the given file name. All other types get "1".
			this.ListFileName = (Type == ParType.List) ? ListFileName : "1";
			this.StartReg = StartReg;

			this.Type = Type;
			// Action-button parameters own a WinForms button whose click writes BtnValue.
			if (Type == ParType.GoGoBtn)
			{
				this.GoGoBtn = new Button();
				this.GoGoBtn.Text = FullName;
				this.GoGoBtn.Click += new EventHandler(this.GoGoBtn_Click);
				this.GoGoBtn.BackColor = Color.Silver;
			}
			if (Type == ParType.None) ReadOnly = true;

			Serie.SymbolStyle.Shape = SymbolShapeEnum.None;
			Serie.LineStyle.Pattern = LinePatternEnum.Solid;
			Serie.LineStyle.Thickness = 2;
			Serie.Label = ShortName;
			// Colors are picked from the number of parameters the device already has. When that
			// count is at or past the palette size it is reduced by size minus one each time, so
			// the last color is skipped on wrap. With ten colors, a count of 12 gives index 3.
			int val = ParentDevice.ParametersList.Count;
			while (val >= Constants.ColorList.Length) val -= (Constants.ColorList.Length - 1);
			Set_color((byte)val);

			if (Type == ParType.List)
			{
				// The list file is an .xls in the device folder. Column 0 holds the code and
				// column 1 the text.
				string FilePath = ParentDevice.DevPath + "\\" + ListFileName + ".xls";
				if (File.Exists(FilePath))
				{
					C1XLBook Book = new C1XLBook();
					Book.Load(FilePath);
					if (Book.Sheets.Count > 0)
					{
						strListLine = "";
						XLSheet sh = Book.Sheets[0];
						// Reads at most 1000 rows, starting at row 0.
						for (int c = 0; c < 1000; c++)
						{
							strAdd = sh[c, 1].Text;
							// The first row with no text in column 1 ends loading. This return
							// leaves the constructor, which has no work left after this point.
							if (strAdd == null) return;

							// The code text is converted by the device's StrToInt and truncated to
							// ushort. strListLine gathers every text with a trailing "|"
							// separator.
							code = (ushort)ParentDevice.StrToInt(sh[c, 0].Text, out i);
							strList.Add(new ListPoint_Class(code, strAdd));
							strListLine += strAdd + "|";
						}
					}
					else this.Type = ParType.Ushort;
				}
				else
				{
					// A missing file, like an empty workbook, turns the parameter into a plain
					// Ushort with no choice list.
					this.Type = ParType.Ushort;
				}
			}
		}
		#endregion конструктор

		#region функции параметра
		
		public ushort ClasterParCount()
		{
			// For coils, one coil per parameter: the head plus each cluster member.
			if (this.RWcommand == CommandType.Cmd010F)
			{
				return (ushort)(this.Claster.Count + 1);
			}
			// Sums the bit widths of the head and every member. Float counts 32 bits, a packed
			// value its bitsCount, and anything else 16.
			ushort ParLConst = 0;
			switch (this.Type)
			{
				case ParType.Float:
					ParLConst = 32;
					break;
				default:
					if (this.bitsCount > 0)
						ParLConst = bitsCount;
					else
						ParLConst = 16;
					break;
			}
			foreach (Parameter_Class par in this.Claster)
			{
				switch (par.Type)
				{
					case ParType.Float:
						ParLConst += 32;
						break;
					default:
						if (par.bitsCount > 0)
							ParLConst += par.bitsCount;
						else
							ParLConst += 16;
						break;
				}
			}
			// Bits become whole bytes, with a minimum of 2, and then whole registers rounded up.
			// Float plus Ushort gives 48 bits, 6 bytes, 3 registers. Two 4-bit values give 8 bits,
			// 1 byte raised to 2, 1 register. Float plus a 3-bit value gives 35 bits, 5 bytes, 3
			// registers.
			ushort ParCount = (ushort)Math.Ceiling((double)ParLConst / 8);
			if (ParCount < 2) ParCount = 2;
			return (ushort)((ParCount + 1) / 2);
		
		}

		//Функция чистки графика
		public void ClearSerie()
		{
			// Takes the same lock as the read paths, so clearing never interleaves with a point
			// being appended.
			lock (Serie)
			{
				Serie.PointData.Clear();
			}
		}
		//функция взятия цвета
		public byte Get_color()
		{
			return this.color;
		}
		//функция получения номера элемента выбранного листа-выбора
		public ushort GetCurrListID(string str)
		{
			// Matches display text to its code. It returns 0 when nothing matches, which looks the
			// same as an entry whose code is 0.
			foreach (ListPoint_Class lp in strList)
				if (lp.ValStr == str) return lp.ID;

			return 0;
		}
		//функция получения строки выбранного листа-выбора

		public string GetCurrListString()
		{
			// Reverse lookup from the current UshortVal. It returns an empty string when no code
			// matches.
			foreach (ListPoint_Class lp in strList)
			{
				if (lp.ID == UshortVal) return lp.ValStr;
			}
			return "";
		}

		//Функция сдвигает значиние от 1го индекса на shStep[0,15] вправо, на место требуемого бита
		private ushort[] ArrayShiftRight(ushort[] DataArray, int shStep)
		{
			// Treats the array as one bit stream with index 0 lowest and shifts it right by
			// shStep. Each word takes the low shStep bits of the next word into its top, and the
			// last word is filled with zeros. With shStep 4, [0x1234, 0x0005] becomes [0x5123,
			// 0x0000].
			ushort[] temp = new ushort[DataArray.Length];
			ushort mask = (ushort)((1 << shStep) - 1);
			for (int i = 0; i < temp.Length; i++)
			{
				temp[i] = (ushort)(DataArray[i] >> shStep);
				if (i < temp.Length - 1)
					temp[i] = (ushort)(temp[i] | ((DataArray[i + 1] & mask)<<(16-shStep)));
			}
			return temp;
		}
		//Функция сдвигает значиние от 1го индекса на shStep[0,15] влево, на место требуемого бита
		private ushort[] ArrayShiftLeft(ushort[] DataArray, int shStep)
		{
			// Shifts the same bit stream left. Each word takes the top shStep bits of the previous
			// word into its bottom, and bits pushed out of the last word are lost. With shStep 4,
			// [0x1234, 0x0005] becomes [0x2340, 0x0051], which frees the low 4 bits of index 0 for
			// the new value.
			ushort[] temp = new ushort[DataArray.Length];
			ushort mask = (ushort)(((1 << shStep) - 1) << (16-shStep));
			for (int i = temp.Length-1; i >= 0; i--)
			{
				temp[i] = (ushort)(DataArray[i] << shStep);
				if (i > 0)
					temp[i] = (ushort)(temp[i] | ((DataArray[i - 1] & mask) >> (16 - shStep)));
			}
			return temp;
		}

		//Функция вернет массив регистров данного параметра + хвост переданного массива
		public unsafe ushort[] SetData(ushort[] DataArray)
		{
			// Puts this parameter's raw value in front of the array and pushes the existing
			// content toward the end. The array keeps its length, so trailing entries fall off;
			// the writers start from a zero array sized by ClasterParCount, so only zero padding
			// is dropped. A Float needs more than two entries and others need at least one,
			// otherwise null is returned.
			ushort[] temp = null;
			switch (this.Type)
			{
				case ParType.None:
					return DataArray;
					
				case ParType.Float:
					if (DataArray.Length > 2)
					{
						temp = new ushort[DataArray.Length];
						// Moves everything two places toward the end to make room for the float's
						// two words.
						for (int i = temp.Length - 1; i > 1; i--) temp[i] = DataArray[i - 2];

						float tempFloat = this.FloatVal - AddedValue + NegateValue;
						// Reads the float's memory as two ushorts. The first half in memory goes
						// to index 1 and the second to index 0, mirroring GetData.
						ushort* tempUSh = (ushort*)(&tempFloat);
						temp[1] = *tempUSh;
						tempUSh++;
						temp[0] = *tempUSh;
					}
					break;
				default:
					if (DataArray.Length > 0)
					{
						// Sshort values go through the same path as their 16-bit two's-complement
						// pattern.
						ushort parVal = (this.Type == ParType.Sshort) ? (ushort)SshortVal : UshortVal;
						if (this.bitsCount > 0) //Может идти упаковка нескольких значений (число - бит) в одном регистре
						{
							// Packed values shift the stream left by bitsCount and then OR the
							// value into the freed low bits of index 0. The value is not masked to
							// bitsCount bits here.
							temp = ArrayShiftLeft(DataArray, bitsCount);
							ushort tVal = (ushort)(parVal - AddedValue + NegateValue);
							temp[0] = (ushort)(tVal | temp[0]);

						}
						else //или они все идут по регистру (все регистры)
						{
							if (DataArray.Length > 0)
							{
								temp = new ushort[DataArray.Length];
								// Whole-register values shift the array by one and take index 0.
								for (int i = temp.Length - 1; i > 0; i--) temp[i] = DataArray[i - 1];
								temp[0] = (ushort)(parVal - AddedValue + NegateValue);
							}
						}
					}
					break;
			}
			return temp;
		}

		//Функция вернет массив регистров - хвост (System.Array.Copy непредлагать :)
		public unsafe ushort[] GetData(ushort[] DataArray)
		{
			// Takes this parameter's raw value from the front of the array, stores it in the typed
			// fields with the offset applied, and returns the rest for the next cluster member.
			// ReadParam chains these calls in the same order the writers built the block. A null
			// input returns null, so later members in a chain simply get null.
			if (DataArray == null) return null;
			ushort[] temp = null;
			switch (this.Type)
			{
				case ParType.None:
					return DataArray;
					
				case ParType.Float:
					if (DataArray.Length > 1)
					{

						float TempFloat = 0;
						// Fills the float's first memory half from index 1 and its second from
						// index 0, the reverse of SetData.
						ushort* tempUS = (ushort*)(&TempFloat);

						*tempUS = DataArray[1];
						tempUS++;
						*tempUS = DataArray[0];

						FloatVal = TempFloat + AddedValue - NegateValue;

						temp = new ushort[DataArray.Length - 2];
						for (int i = 2; i < DataArray.Length; i++) temp[i - 2] = DataArray[i];

						if (this.GraphExchangeable)
						{

							lock (this.Serie)
							{
								// Chart recording uses the same trim rule as the read methods:
								// append a time-stamped point, then drop the oldest until the
								// count fits GraphPointCount.
								if (this.GraphPointCount > 1)
								{
									this.Serie.X.Add(DateTime.Now);
									this.Serie.Y.Add(FloatVal);

									while (this.Serie.X.Length > GraphPointCount)
									{
										this.Serie.X.RemoveAt(0);
										this.Serie.Y.RemoveAt(0);
									}
								}
							}
						}
					}
					break;
				default:
					if (DataArray.Length > 0)
					{
						if (this.bitsCount > 0) //Может идти упаковка нескольких значений (число - бит) в одном регистре
						{
							
							// Keeps the low bitsCount bits of index 0. For bitsCount 4 the mask is
							// 0x000F.
							ushort mask = (ushort)(Math.Pow(2, bitsCount) - 1);
							UshortVal = (ushort)((DataArray[0] & mask) + AddedValue - NegateValue);
							// Packed values shift the stream right instead of removing a word, so
							// the returned array keeps its length.
							temp = ArrayShiftRight(DataArray, this.bitsCount);
						}
						else //или они все идут по регистру (все регистры)
						{
							UshortVal = (ushort)(DataArray[0] + AddedValue - NegateValue);
							// An empty tail array comes back when this value used the last
							// register.
							temp = new ushort[DataArray.Length - 1];
							for (int i = 1; i < DataArray.Length; i++) temp[i - 1] = DataArray[i];
						}

						if (this.GraphExchangeable)
						{
							lock (this.Serie)
							{
								if (this.GraphPointCount > 1)
								{
									this.Serie.X.Add(DateTime.Now);
									this.Serie.Y.Add((float)UshortVal);

									while (this.Serie.X.Length > GraphPointCount)
									{
										this.Serie.X.RemoveAt(0);
										this.Serie.Y.RemoveAt(0);
									}
								}
							}
						}
					}
					break;
			}
			// Derives BoolVal or SshortVal from the UshortVal just decoded. Float results do not
			// reach these branches, and every case returns the tail.
			switch (this.Type)
			{
				case ParType.Bool:
					this.BoolVal = (this.UshortVal == 0) ? false : true;
					return temp;
					
				case ParType.GoGoBtn:
					return temp;

				case ParType.Sshort:
					this.SshortVal = (short)this.UshortVal;
					return temp;
					
				case ParType.bit1:
					this.BoolVal = ((this.UshortVal & 1) == 1) ? true : false;
					return temp;
					
				case ParType.bit2:
					this.BoolVal = ((this.UshortVal & 2) == 2) ? true : false;
					return temp;
					
				case ParType.bit3:
					this.BoolVal = ((this.UshortVal & 4) == 4) ? true : false;
					return temp;
					
				case ParType.bit4:
					this.BoolVal = ((this.UshortVal & 8) == 8) ? true : false;
					return temp;
					
				case ParType.bit5:
					this.BoolVal = ((this.UshortVal & 16) == 16) ? true : false;
					return temp;
					
				case ParType.bit6:
					this.BoolVal = ((this.UshortVal & 32) == 32) ? true : false;
					return temp;
					
				case ParType.bit7:
					this.BoolVal = ((this.UshortVal & 64) == 64) ? true : false;
					return temp;
					
				case ParType.bit8:
					this.BoolVal = ((this.UshortVal & 128) == 128) ? true : false;
					return temp;
					
				case ParType.bit9:
					this.BoolVal = ((this.UshortVal & 256) == 256) ? true : false;
					return temp;
					
				case ParType.bit10:
					this.BoolVal = ((this.UshortVal & 512) == 512) ? true : false;
					return temp;
					
				case ParType.bit11:
					this.BoolVal = ((this.UshortVal & 1024) == 1024) ? true : false;
					return temp;
					
				case ParType.bit12:
					this.BoolVal = ((this.UshortVal & 2048) == 2048) ? true : false;
					return temp;
					
				case ParType.bit13:
					this.BoolVal = ((this.UshortVal & 4096) == 4096) ? true : false;
					return temp;
					
				case ParType.bit14:
					this.BoolVal = ((this.UshortVal & 8192) == 8192) ? true : false;
					return temp;
					
				case ParType.bit15:
					this.BoolVal = ((this.UshortVal & 16384) == 16384) ? true : false;
					return temp;
					
				case ParType.bit16:
					this.BoolVal = ((this.UshortVal & 32768) == 32768) ? true : false;
					return temp;
							
				default:
					return temp;
			}
		}
		//Функция записи значения параметра
		public string InvalidateParam()
		{
			// Writes the values already stored in the fields back to the device. Read-only
			// parameters report success without writing.
			if (this.ReadOnly) return "";
			switch (this.Security)
			{
				case SecurityEnum.OTK:
					// A non-empty message from sending the pass code aborts the write and is
					// returned to the caller.
					string SecureMsg = this.ParentDevice.WriteSHAcode(this.ParentDevice.psvd_DQC_lvl, Constants.psvd_DQC);
					if (SecureMsg != "") return SecureMsg;
					break;
				case SecurityEnum.Adjuster:
					SecureMsg = this.ParentDevice.WriteSHAcode(this.ParentDevice.psvd_Adjuster_lvl, Constants.psvd_Adjuster);
					if (SecureMsg != "") return SecureMsg;
					break;
			}

			switch (this.Type)
			{
				case ParType.None:
					return "Param type - None.";
					
				case ParType.Float:
					return this.WriteFloat(this.FloatVal);
					
				case ParType.Ushort:
					return this.WriteUshort(this.UshortVal);

				case ParType.Sshort:
					return this.WriteSshort(this.SshortVal);

				case ParType.List:
					return this.WriteUshort(this.UshortVal);
				case ParType.String:
					return this.WriteString(this.StringVal);

				case ParType.Bool:
					return this.WriteUshort(this.BoolVal ? (ushort)1 : (ushort)0);
					
				case ParType.GoGoBtn:
					return "";
					
				case ParType.bit1:
				case ParType.bit2:
				case ParType.bit3:
				case ParType.bit4:
				case ParType.bit5:
				case ParType.bit6:
				case ParType.bit7:
				case ParType.bit8:
				case ParType.bit9:
				case ParType.bit10:
				case ParType.bit11:
				case ParType.bit12:
				case ParType.bit13:
				case ParType.bit14:
				case ParType.bit15:
				case ParType.bit16:
					// BoolVal is captured first because ReadParam below overwrites UshortVal and
					// BoolVal with the device's current register.
					bool bitVal = this.BoolVal;
					string rMsg = ReadParam(); //для начала читаем старое значение
					if (rMsg != "") return rMsg;
					
					ushort mask = 0;
					switch (this.Type)
					{
						case ParType.bit1: mask = 1; break;
						
						case ParType.bit2: mask = 2; break;
						
						case ParType.bit3: mask = 4; break;
						
						case ParType.bit4: mask = 8; break;
						
						case ParType.bit5: mask = 16; break;
						
						case ParType.bit6: mask = 32; break;
						
						case ParType.bit7: mask = 64; break;
						
						case ParType.bit8: mask = 128; break;
						
						case ParType.bit9: mask = 256; break;
						
						case ParType.bit10: mask = 512; break;
						
						case ParType.bit11: mask = 1024; break;
						
						case ParType.bit12: mask = 2048; break;
						
						case ParType.bit13: mask = 4096; break;
						
						case ParType.bit14: mask = 8192; break;
						
						case ParType.bit15: mask = 16384; break;

						case ParType.bit16: mask = 32768; break;
					}

					// Sets or clears only this parameter's bit, so the other bits read from the
					// device are kept. For bit3 (mask 4) with register 0x0011 and BoolVal true,
					// 0x0015 is written.
					this.UshortVal = (bitVal) ? (ushort)(this.UshortVal | mask) : (ushort)(this.UshortVal & ~mask);
					this.BoolVal = bitVal;

					return this.WriteUshort(this.UshortVal);
					
				case ParType.ExchangeSwitch:
					return "";
					
				default:
					return "Param type - Unknown";
			}
		}
		//Функция чтения параметра в графический файл
		public string LoadFile(StreamReader sr)
		{
			// Reads four lines in the order SaveToFile writes them: float, ushort, string, bool.
			// The conversions use the current culture and throw on text they cannot parse.
			if (sr == null) return "readstream is empty";
			string TempStr = sr.ReadLine();
			this.FloatVal = (float)Convert.ToDouble(TempStr);
			this.UshortVal = Convert.ToUInt16(sr.ReadLine());
			this.StringVal = sr.ReadLine();
			this.BoolVal = Convert.ToBoolean(sr.ReadLine());
			return "";
		}
		//Функция чтения float параметра
		public unsafe string ReadFloat()
		{
			if (this.ParentDevice == null) return "ParentDevice = null - Unexpected";
			// The device fills FloatVal by ref. The offset is applied afterwards, whether or not
			// msg reports an error.
			string msg = this.ParentDevice.ReadFloat(this.StartReg, ref FloatVal, this.ShortName);
			FloatVal = FloatVal + AddedValue - NegateValue;
			if (this.HEXedited)
			{
				try
				{
					string temp = "";
					float tempF = FloatVal;
					// The float's four bytes go to the port's HexToStr, and the text is kept in
					// StringVal. A conversion exception is added to the message instead of being
					// thrown.
					this.ParentDevice.ParentPort.HexToStr((byte*)(&tempF), ref temp, 4);
					StringVal = temp;
				}
				catch (Exception e) { msg += " " + e.Message; }
			}
			if (this.GraphExchangeable)
			{
				lock (this.Serie)
				{
					// Returns early, inside the lock, when recording is effectively off.
					if (this.GraphPointCount <= 1)
							return msg;
					
					this.Serie.X.Add(DateTime.Now);
					this.Serie.Y.Add(FloatVal);

					while (this.Serie.X.Length > GraphPointCount)
					{
						this.Serie.X.RemoveAt(0);
						this.Serie.Y.RemoveAt(0);
					}
				}
			}
			return msg;
		}
		//Функция чтения параметра
		public string ReadParam()
		{
			// Cluster members are filled in when their head is read, so a direct read of a member
			// does nothing.
			if (Grupped) return "";
			// A head with members, or any coil parameter, is fetched in one block request and
			// split with GetData.
			if (this.Claster.Count != 0 || this.RWcommand == CommandType.Cmd010F)
			{
				ushort ClasterParCount = this.ClasterParCount();
				bool wasOpen = false;
				// wasOpen means this call opened the port itself, so it closes the port again
				// after the request. A port the caller left open stays open.
				if (!this.ParentDevice.ParentPort.Opened)
				{
					this.ParentDevice.ParentPort.OpenPort();
					wasOpen = true;
				}
				if (!this.ParentDevice.ParentPort.Opened)
				{
					// The error message for code 0xf7 is returned when the port still is not open
					// after the attempt.
					return this.ParentDevice.ParentPort.DecryptError(0xf7);
				}
				byte Err = 0;
				ushort[] masReg = null;
				// Only 03 register and 01 coil reads are issued here. Any other RWcommand leaves
				// masReg null and ends in the error branch.
				if (this.RWcommand == CommandType.Cmd0310) masReg = this.ParentDevice.ParentPort.ReadRegisters03(this.ParentDevice.Address, this.StartReg, ClasterParCount, ref Err);
				else if (this.RWcommand == CommandType.Cmd010F) masReg = this.ParentDevice.ParentPort.ReadCoils01(this.ParentDevice.Address, this.StartReg, ClasterParCount, ref Err);
				if (wasOpen) this.ParentDevice.ParentPort.Close();
				if (masReg != null)
				{
					// A register reply of the wrong length is rejected before decoding. Coil
					// replies are not length-checked.
					if (masReg.Length != ClasterParCount && this.RWcommand == CommandType.Cmd0310)
						return "Чёта ни то в группе читается.";
					// Swaps the two bytes of every word for packed layouts: 0x1234 becomes 0x3412.
					// The write paths apply the same swap before sending.
					if (bitsCount > 0)
					{
						ushort tempUs = 0;
						for (int i = 0; i < masReg.Length; i++)
						{
							tempUs = (byte)((masReg[i] & 0xFF00) >> 8);
							masReg[i] <<= 8;
							masReg[i] |= tempUs;
						}
					}
					// The head decodes first, then each member in list order, each taking its
					// words from the front of what is left.
					masReg = this.GetData(masReg);
					foreach (Parameter_Class par in this.Claster)
						masReg = par.GetData(masReg);
					
					return "";
				}
				else
				{
					return this.ShortName + " - " + this.ParentDevice.ParentPort.DecryptError(Err);
				}
			}
			// Single-value reads. Bool, list, button and all bit types read one whole register
			// through ReadUshort.
			switch (this.Type)
			{
				case ParType.None:
					return "Param type - None.";
					
				case ParType.Float:
					return this.ReadFloat();
					
				case ParType.Ushort:
					return this.ReadUshort();

				case ParType.Sshort:
					return this.ReadSshort();

				case ParType.List:
					return this.ReadUshort();

				case ParType.String:
					return this.ReadString();

				case ParType.Bool:
					return this.ReadUshort();

				case ParType.GoGoBtn:
					return this.ReadUshort();
				case ParType.bit1:
					return this.ReadUshort();
				case ParType.bit2:
					return this.ReadUshort();
				case ParType.bit3:
					return this.ReadUshort();
				case ParType.bit4:
					return this.ReadUshort();
				case ParType.bit5:
					return this.ReadUshort();
				case ParType.bit6:
					return this.ReadUshort();
				case ParType.bit7:
					return this.ReadUshort();
				case ParType.bit8:
					return this.ReadUshort();
				case ParType.bit9:
					return this.ReadUshort();
				case ParType.bit10:
					return this.ReadUshort();
				case ParType.bit11:
					return this.ReadUshort();
				case ParType.bit12:
					return this.ReadUshort();
				case ParType.bit13:
					return this.ReadUshort();
				case ParType.bit14:
					return this.ReadUshort();
				case ParType.bit15:
					return this.ReadUshort();
				case ParType.bit16:
					return this.ReadUshort();


				default:
					return "Param type - Unknown";
			}
		}
		//Функция чтения ushort параметра
		public unsafe string ReadUshort()
		{
			if (this.ParentDevice == null) return "ParentDevice = null - Unexpected";
			// The device fills UshortVal by ref with the raw register.
			string msg = this.ParentDevice.ReadUshort(this.StartReg, ref UshortVal, this.ShortName);
			// BoolVal is taken from the raw register, before the offset below changes UshortVal.
			switch (this.Type)
			{
				case ParType.Bool:
					this.BoolVal = (this.UshortVal == 0) ? false : true;
					break;
				case ParType.bit1:
					this.BoolVal = ((this.UshortVal & 1) == 1) ? true : false;
					break;
				case ParType.bit2:
					this.BoolVal = ((this.UshortVal & 2) == 2) ? true : false;
					break;
				case ParType.bit3:
					this.BoolVal = ((this.UshortVal & 4) == 4) ? true : false;
					break;
				case ParType.bit4:
					this.BoolVal = ((this.UshortVal & 8) == 8) ? true : false;
					break;
				case ParType.bit5:
					this.BoolVal = ((this.UshortVal & 16) == 16) ? true : false;
					break;
				case ParType.bit6:
					this.BoolVal = ((this.UshortVal & 32) == 32) ? true : false;
					break;
				case ParType.bit7:
					this.BoolVal = ((this.UshortVal & 64) == 64) ? true : false;
					break;
				case ParType.bit8:
					this.BoolVal = ((this.UshortVal & 128) == 128) ? true : false;
					break;
				case ParType.bit9:
					this.BoolVal = ((this.UshortVal & 256) == 256) ? true : false;
					break;
				case ParType.bit10:
					this.BoolVal = ((this.UshortVal & 512) == 512) ? true : false;
					break;
				case ParType.bit11:
					this.BoolVal = ((this.UshortVal & 1024) == 1024) ? true : false;
					break;
				case ParType.bit12:
					this.BoolVal = ((this.UshortVal & 2048) == 2048) ? true : false;
					break;
				case ParType.bit13:
					this.BoolVal = ((this.UshortVal & 4096) == 4096) ? true : false;
					break;
				case ParType.bit14:
					this.BoolVal = ((this.UshortVal & 8192) == 8192) ? true : false;
					break;
				case ParType.bit15:
					this.BoolVal = ((this.UshortVal & 16384) == 16384) ? true : false;
					break;
				case ParType.bit16:
					this.BoolVal = ((this.UshortVal & 32768) == 32768) ? true : false;
					break;
			}
			// The offset wraps in ushort arithmetic. With AddedValue 10 and raw 65530, the result
			// is 4.
			UshortVal = (ushort)(UshortVal + AddedValue - NegateValue);

			if (this.HEXedited)
			{
				try
				{
					string temp = "";
					ushort tempI = this.UshortVal;
					this.ParentDevice.ParentPort.HexToStr((byte*)(&tempI), ref temp, 2);
					StringVal = temp;
				}
				catch (Exception e) { msg += " " + e.Message; }
			}

			if (this.GraphExchangeable)
			{
				lock (this.Serie)
				{
					if (this.GraphPointCount <= 1)
						return msg;
					this.Serie.X.Add(DateTime.Now);
					this.Serie.Y.Add((float)UshortVal);

					while (this.Serie.X.Length > GraphPointCount)
					{
						this.Serie.X.RemoveAt(0);
						this.Serie.Y.RemoveAt(0);
					}
				}
			}
			return msg;
		}
		public unsafe string ReadSshort()
		{
			if (this.ParentDevice == null) return "ParentDevice = null - Unexpected";
			// Same flow as ReadUshort, with a signed value: device read by ref, offset, optional
			// hex text, chart point.
			string msg = this.ParentDevice.ReadSshort(this.StartReg, ref SshortVal, this.ShortName);

			SshortVal = (short)(SshortVal + AddedValue - NegateValue);

			if (this.HEXedited)
			{
				try
				{
					string temp = "";
					short tempI = this.SshortVal;
					this.ParentDevice.ParentPort.HexToStr((byte*)(&tempI), ref temp, 2);
					StringVal = temp;
				}
				catch (Exception e) { msg += " " + e.Message; }
			}

			if (this.GraphExchangeable)
			{
				lock (this.Serie)
				{
					if (this.GraphPointCount <= 1)
						return msg;
					this.Serie.X.Add(DateTime.Now);
					this.Serie.Y.Add((float)SshortVal);

					while (this.Serie.X.Length > GraphPointCount)
					{
						this.Serie.X.RemoveAt(0);
						this.Serie.Y.RemoveAt(0);
					}
				}
			}
			return msg;
		}


		//Функция чтения string параметра
		public string ReadString()
		{
			if (this.ParentDevice == null) return "ParentDevice = null - Unexpected";
			// The string is read from StartReg with 8 as the length argument. No offset, hex text
			// or chart is involved.
			string msg = this.ParentDevice.ReadString(this.StartReg, 8, ref StringVal, this.ShortName);
			return msg;
		}

		//Функция фнопки-действия
		private void GoGoBtn_Click(object sender, EventArgs e)
		{
			// The button acts only while the device's StopEx flag is set; otherwise a warning is
			// shown and nothing is written.
			if (!ParentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			ushort res = 1;
			// res starts at 1, so a failed write also ends in the "execution error 1" box after
			// the write error box.
			string err = WriteUshort(this.BtnValue);
			if (err == "")
			{
				if (Wait)
				{
					// Polls up to 30 times at 500 ms intervals, about 15 s in total, until the
					// register leaves 1. The last value read becomes the result code.
					for (int i = 0; i < 30; i++)
					{
						System.Threading.Thread.Sleep(500);
						err = ReadParam();
						res = UshortVal;
						if (res != 1) break;
					}
				}
				else res = 0;
			}
			else MessageBox.Show("GoSelfCalibADC(wr) - " + err, Constants.ErrorCaption, MessageBoxButtons.OK);

			// Result 0 counts as success. Without Wait, a successful write alone sets it to 0.
			if (res == 0)
				MessageBox.Show("Процесс успешно завершен.", Constants.OkCaption, MessageBoxButtons.OK);
			else MessageBox.Show("Ошибка выполнения " + res.ToString() + ".", Constants.ErrorCaption, MessageBoxButtons.OK);
			// Runs the channel-tab read on the main form's exchange thread, and refreshes the tab
			// only if ExchangeThread reports true.
			if (AfterRefresh)
			{
				if (MainForm.MForm.ExchangeThread(new System.Threading.ThreadStart(MainForm.MForm.ReadChannalsTab)))
					MainForm.MForm.ReFreshChannalsTab(ParentDevice);
			}
			// Re-reads each dependent parameter one by one and then refreshes the channel tab.
			// Read errors are ignored.
			if (RefreshOne)
			{
				foreach (Parameter_Class par in RefreshablePar)
					par.ReadParam();
				MainForm.MForm.ReFreshChannalsTab(ParentDevice);
			}
		}

		//Функция записи параметра в графический файл
		public string SaveToFile(StreamWriter sw)
		{
			// Writes the four values one per line in the order LoadFile expects. Changing the
			// order breaks files already saved.
			if (sw == null) return "writestream is empty";
			sw.WriteLine(this.FloatVal.ToString());
			sw.WriteLine(this.UshortVal.ToString());
			sw.WriteLine(StringVal);
			sw.WriteLine(this.BoolVal.ToString());
			return "";
		}
		//функция установки цвета
		public void Set_color(byte val)
		{
			// Out-of-range indices are clamped to the last palette entry, and line and symbol get
			// the same color.
			if (val >= Constants.ColorList.Length) val = (byte)(Constants.ColorList.Length - 1);
			this.color = val;
			this.Serie.LineStyle.Color = Constants.ColorList[this.color];
			this.Serie.SymbolStyle.Color = this.Serie.LineStyle.Color;
		}
		//Функция записи float параметра
		public string WriteFloat(float Val)
		{
			if (this.ParentDevice == null) return "ParentDevice = null - Unexpected";

			// Grouped parameters write through the block head: the first parameter in the device
			// list with the same StartReg. This parameter itself is the head when it comes first.
			if (Grupped)
			{
				FloatVal = Val;
				Parameter_Class para = this;
				foreach (Parameter_Class par in ParentDevice.ParametersList)
				{
					if (par.StartReg == this.StartReg)
					{
						para = par;
						break;
					}
				}

				if (para.Claster.Count != 0)
				{
					ushort ClasterParCount = para.ClasterParCount();
					ushort[] ParData = new ushort[ClasterParCount];
					// Packs from the last member back to the head, so the head ends at index 0 and
					// each member follows in list order.
					for (int i = para.Claster.Count - 1; i >= 0; i--)
						ParData = ((Parameter_Class)para.Claster[i]).SetData(ParData);

					ParData = para.SetData(ParData);

					bool wasOpen = false;
					if (!ParentDevice.ParentPort.Opened)
					{
						ParentDevice.ParentPort.OpenPort();
						wasOpen = true;
					}
					if (ParentDevice.ParentPort.Opened)
					{
						byte Err = 0;
						// The whole block goes out in one register write (function 10). A head
						// with no members falls through to the single write below.
						bool wResult = ParentDevice.ParentPort.WriteRegisters10(this.ParentDevice.Address, StartReg, ClasterParCount, ParData, ref Err);
						if (wasOpen) ParentDevice.ParentPort.Close();

						if (!wResult)
						{
							return this.Name + " - " + ParentDevice.ParentPort.DecryptError(Err);
						}
						else return "";
					}
					else return ParentDevice.ParentPort.DecryptError(0xf7);
				}
			}

			// The device gets the raw value, minus AddedValue plus NegateValue. On success
			// FloatVal keeps the caller's value rather than the raw one.
			string tMsg = this.ParentDevice.WriteFloat(this.StartReg, Val - AddedValue + NegateValue, ref this.FloatVal, this.ShortName);
			if (tMsg == "") this.FloatVal = Val;
			return tMsg;
		}

		//Функция записи параметра
		public unsafe string WriteParam(object Val)
		{
			// Same guards as InvalidateParam. After the pass code, the value is converted from Val
			// and stored before it is written.
			if (this.ReadOnly) return "";
			switch (this.Security)
			{
				case SecurityEnum.OTK:
					string SecureMsg = this.ParentDevice.WriteSHAcode(this.ParentDevice.psvd_DQC_lvl, Constants.psvd_DQC);
					if (SecureMsg != "") return SecureMsg;
					break;
				case SecurityEnum.Adjuster:
					SecureMsg = this.ParentDevice.WriteSHAcode(this.ParentDevice.psvd_Adjuster_lvl, Constants.psvd_Adjuster);
					if (SecureMsg != "") return SecureMsg;
					break;
			}
			// Hex editing takes text for Float, Ushort and Sshort. The length argument is 8 for
			// the float and 4 for the 16-bit types, twice the byte size of each target. Other
			// types go on to the normal switch.
			if (this.HEXedited && Val is string)
			{
				this.StringVal = (string)Val;
				switch (this.Type)
				{
					case ParType.Float:
						float tempFloat = 0;
						this.ParentDevice.ParentPort.StrToHex((byte*)(&tempFloat), (string)Val, 8, 0);
						this.FloatVal = tempFloat;
						return WriteFloat(tempFloat);
						
					case ParType.Ushort:
						ushort tempUShort = 0;
						this.ParentDevice.ParentPort.StrToHex((byte*)(&tempUShort), (string)Val, 4, 0);
						this.UshortVal = tempUShort;
						return WriteUshort(tempUShort);

					case ParType.Sshort:
						short tempSShort = 0;
						this.ParentDevice.ParentPort.StrToHex((byte*)(&tempSShort), (string)Val, 4, 0);
						this.SshortVal = tempSShort;
						return WriteSshort(tempSShort);
				}
			}
			switch (this.Type)
			{
				case ParType.None:
					return "Param type - None.";
					
				case ParType.Float:
					if (!(Val is float)) return "Incorrect value type.";
					this.FloatVal = (float)Val;
					return this.WriteFloat(this.FloatVal);
					
				case ParType.Ushort:
					if (!(Val is ushort)) return "Incorrect value type.";
					this.UshortVal = (ushort)Val;
					return this.WriteUshort(this.UshortVal);

				case ParType.List:
					if (!(Val is string)) return "Incorrect value type.";
					this.StringVal = (string)Val;
					// List writes take the display text and send its code. Text not in the list
					// sends 0.
					return this.WriteUshort(this.GetCurrListID(this.StringVal));
				case ParType.String:
					this.StringVal = (string)Val;
					return this.WriteString(this.StringVal);

				case ParType.Bool:
					if (!(Val is bool)) return "Incorrect value type.";
					this.BoolVal = (bool)Val;
					return this.WriteUshort(this.BoolVal ? (ushort)1 : (ushort)0);
					
				case ParType.GoGoBtn:
					return "";
					
				case ParType.bit1:
				case ParType.bit2:
				case ParType.bit3:
				case ParType.bit4:
				case ParType.bit5:
				case ParType.bit6:
				case ParType.bit7:
				case ParType.bit8:
				case ParType.bit9:
				case ParType.bit10:
				case ParType.bit11:
				case ParType.bit12:
				case ParType.bit13:
				case ParType.bit14:
				case ParType.bit15:
				case ParType.bit16:
					// Read-modify-write as in InvalidateParam. Here the new bit state comes from
					// Val.
					string rMsg = ReadParam(); //для начала читаем старое значение
					if (rMsg != "") return rMsg;
					
					ushort mask = 0;
					switch (this.Type)
					{
						case ParType.bit1: mask = 1; break;
						
						case ParType.bit2: mask = 2; break;
						
						case ParType.bit3: mask = 4; break;
						
						case ParType.bit4: mask = 8; break;
						
						case ParType.bit5: mask = 16; break;
						
						case ParType.bit6: mask = 32; break;
						
						case ParType.bit7: mask = 64; break;
						
						case ParType.bit8: mask = 128; break;
						
						case ParType.bit9: mask = 256; break;
						
						case ParType.bit10: mask = 512; break;
						
						case ParType.bit11: mask = 1024; break;
						
						case ParType.bit12: mask = 2048; break;
						
						case ParType.bit13: mask = 4096; break;
						
						case ParType.bit14: mask = 8192; break;
						
						case ParType.bit15: mask = 16384; break;

						case ParType.bit16: mask = 32768; break;
					}

					this.UshortVal = ((bool)Val) ? (ushort)(this.UshortVal | mask) : (ushort)(this.UshortVal & ~mask);
					this.BoolVal = (bool)Val;

					return this.WriteUshort(this.UshortVal);
					
				// ExchangeSwitch only stores the flag locally and writes nothing to the device.
				case ParType.ExchangeSwitch:
					if (Val is bool) this.BoolVal = (bool)Val;
					else return "Incorrect value type.";
					return "";

				case ParType.Sshort:
					if (!(Val is short)) return "Incorrect value type.";
					this.SshortVal = (short)Val;
					return this.WriteSshort(this.SshortVal);
					
				default:
					return "Param type - Unknown";
			}
		}
		//Функция записи ushort параметра
		public string WriteUshort(ushort Val)
		{
			if (this.ParentDevice == null) return "ParentDevice = null - Unexpected";

			// Grouped parameters, heads with members and coils all go through the block path. A
			// grouped parameter whose head has no members falls through to the single write.
			if (Grupped || this.Claster.Count > 0 || this.RWcommand == CommandType.Cmd010F)
			{
				this.UshortVal = Val;
				Parameter_Class para = this;
				foreach (Parameter_Class par in ParentDevice.ParametersList)
				{
					if (par.StartReg == this.StartReg)
					{
						para = par;
						break;
					}
				}
				// The member check uses the head's cluster, but the coil check uses this
				// parameter's own RWcommand.
				if (para.Claster.Count != 0 || this.RWcommand == CommandType.Cmd010F)
				{
					ushort ClasterParCount = para.ClasterParCount();
					ushort[] ParData = new ushort[ClasterParCount];
					for (int i = para.Claster.Count - 1; i >= 0; i--)
						ParData = ((Parameter_Class)para.Claster[i]).SetData(ParData);

					ParData = para.SetData(ParData);

					// Byte swap as in ReadParam: 0x1234 becomes 0x3412. It is driven by this
					// parameter's bitsCount, not the head's.
					if (this.bitsCount > 0)
					{
						ushort TempUs = 0;
						for (int i = 0; i < ParData.Length; i++)
						{
							TempUs = (byte)((ParData[i] & 0xFF00) >> 8);
							ParData[i] <<= 8;
							ParData[i] |= TempUs;
						}
					}

					bool wasOpen = false;
					if (!ParentDevice.ParentPort.Opened)
					{
						ParentDevice.ParentPort.OpenPort();
						wasOpen = true;
					}
					if (ParentDevice.ParentPort.Opened)
					{
						byte Err = 0;
						bool wResult = false;
						// Registers go out with function 10 and coils with function 0F. For any
						// other RWcommand nothing is sent, and the result reports failure.
						if (this.RWcommand == CommandType.Cmd0310) wResult = ParentDevice.ParentPort.WriteRegisters10(this.ParentDevice.Address, StartReg, ClasterParCount, ParData, ref Err);
						else if (this.RWcommand == CommandType.Cmd010F) wResult = ParentDevice.ParentPort.WriteCoils0F(this.ParentDevice.Address, StartReg, ClasterParCount, ParData, ref Err);
						if (wasOpen) ParentDevice.ParentPort.Close();

						if (!wResult)
						{
							return this.Name + " - " + ParentDevice.ParentPort.DecryptError(Err);
						}
						else return "";
					}
					else return ParentDevice.ParentPort.DecryptError(0xf7);
				}
			}
			// Single-register write of the offset raw value. On success UshortVal keeps the
			// caller's value.
			string tMsg = this.ParentDevice.WriteUshort(this.StartReg, (ushort)(Val - this.AddedValue + NegateValue), ref this.UshortVal, this.ShortName);
			if (tMsg == "") this.UshortVal = Val;
			return tMsg;
		}

		//Функция записи short параметра
		public string WriteSshort(short Val)
		{
			if (this.ParentDevice == null) return "ParentDevice = null - Unexpected";

			// Same block logic as WriteUshort. The head's SetData packs SshortVal as its 16-bit
			// pattern.
			if (Grupped || this.Claster.Count > 0 || this.RWcommand == CommandType.Cmd010F)
			{
				this.SshortVal = Val;
				Parameter_Class para = this;
				foreach (Parameter_Class par in ParentDevice.ParametersList)
				{
					if (par.StartReg == this.StartReg)
					{
						para = par;
						break;
					}
				}
				if (para.Claster.Count != 0 || this.RWcommand == CommandType.Cmd010F)
				{
					ushort ClasterParCount = para.ClasterParCount();
					ushort[] ParData = new ushort[ClasterParCount];
					for (int i = para.Claster.Count - 1; i >= 0; i--)
						ParData = ((Parameter_Class)para.Claster[i]).SetData(ParData);

					ParData = para.SetData(ParData);

					if (this.bitsCount > 0)
					{
						ushort TempUs = 0;
						for (int i = 0; i < ParData.Length; i++)
						{
							TempUs = (byte)((ParData[i] & 0xFF00) >> 8);
							ParData[i] <<= 8;
							ParData[i] |= TempUs;
						}
					}

					bool wasOpen = false;
					if (!ParentDevice.ParentPort.Opened)
					{
						ParentDevice.ParentPort.OpenPort();
						wasOpen = true;
					}
					if (ParentDevice.ParentPort.Opened)
					{
						byte Err = 0;
						bool wResult = false;
						if (this.RWcommand == CommandType.Cmd0310) wResult = ParentDevice.ParentPort.WriteRegisters10(this.ParentDevice.Address, StartReg, ClasterParCount, ParData, ref Err);
						else if (this.RWcommand == CommandType.Cmd010F) wResult = ParentDevice.ParentPort.WriteCoils0F(this.ParentDevice.Address, StartReg, ClasterParCount, ParData, ref Err);
						if (wasOpen) ParentDevice.ParentPort.Close();

						if (!wResult)
						{
							return this.Name + " - " + ParentDevice.ParentPort.DecryptError(Err);
						}
						else return "";
					}
					else return ParentDevice.ParentPort.DecryptError(0xf7);
				}
			}
			// The offset is applied in int and truncated to short. On success SshortVal keeps the
			// caller's value.
			string tMsg = this.ParentDevice.WriteSshort(this.StartReg, (short)(Val - this.AddedValue + NegateValue), ref this.SshortVal, this.ShortName);
			if (tMsg == "") this.SshortVal = Val;
			return tMsg;
		}

		//Функция записи string параметра
		public string WriteString(string Val)
		{
			if (this.ParentDevice == null) return "ParentDevice = null - Unexpected";

			// Same block logic as WriteUshort. In a block, SetData packs a String parameter from
			// its UshortVal, not from StringVal.
			if (Grupped || this.Claster.Count > 0 || this.RWcommand == CommandType.Cmd010F)
			{
				this.StringVal = Val;
				Parameter_Class para = this;
				foreach (Parameter_Class par in ParentDevice.ParametersList)
				{
					if (par.StartReg == this.StartReg)
					{
						para = par;
						break;
					}
				}
				if (para.Claster.Count != 0 || this.RWcommand == CommandType.Cmd010F)
				{
					ushort ClasterParCount = para.ClasterParCount();
					ushort[] ParData = new ushort[ClasterParCount];
					for (int i = para.Claster.Count - 1; i >= 0; i--)
						ParData = ((Parameter_Class)para.Claster[i]).SetData(ParData);

					ParData = para.SetData(ParData);

					if (this.bitsCount > 0)
					{
						ushort TempUs = 0;
						for (int i = 0; i < ParData.Length; i++)
						{
							TempUs = (byte)((ParData[i] & 0xFF00) >> 8);
							ParData[i] <<= 8;
							ParData[i] |= TempUs;
						}
					}

					bool wasOpen = false;
					if (!ParentDevice.ParentPort.Opened)
					{
						ParentDevice.ParentPort.OpenPort();
						wasOpen = true;
					}
					if (ParentDevice.ParentPort.Opened)
					{
						byte Err = 0;
						bool wResult = false;
						if (this.RWcommand == CommandType.Cmd0310) wResult = ParentDevice.ParentPort.WriteRegisters10(this.ParentDevice.Address, StartReg, ClasterParCount, ParData, ref Err);
						else if (this.RWcommand == CommandType.Cmd010F) wResult = ParentDevice.ParentPort.WriteCoils0F(this.ParentDevice.Address, StartReg, ClasterParCount, ParData, ref Err);
						if (wasOpen) ParentDevice.ParentPort.Close();

						if (!wResult)
						{
							return this.Name + " - " + ParentDevice.ParentPort.DecryptError(Err);
						}
						else return "";
					}
					else return ParentDevice.ParentPort.DecryptError(0xf7);
				}
			}
			// A direct string write passes 8 as the length argument, the same as ReadString.
			string tMsg = this.ParentDevice.WriteString(this.StartReg, Val, 8, ref this.StringVal, this.ShortName);
			if (tMsg == "") this.StringVal = Val;
			return tMsg;
		}

		#endregion функции параметра
	}
}
