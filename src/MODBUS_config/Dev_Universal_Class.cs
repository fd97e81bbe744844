/*
 * Models one MODBUS slave device on a serial port, built from spreadsheet descriptions in a folder
 * named after the device type. CreateDevice reads Device.xls into ParametersList. Grid_Class then
 * loads layout sheets that place those same parameter objects into cells and mark some of them for
 * polling. StartExchange runs Exchange on a worker thread, which reads the marked parameters every
 * ExPeriod milliseconds until StopEx is set and collects error texts in LastErrMsg. The typed
 * register helpers and the command methods open the port themselves if needed, return an empty
 * string or an error/status text, and close the port again only if they opened it.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.Threading;
using System.IO;
using C1.C1Excel;

namespace MODBUS_config
{
	/// <summary>
	/// One device at slave Address on ParentPort. ParametersList holds every parameter in
	/// Device.xls row order, and the grids only reference objects from that list.
	/// </summary>
	public class Dev_Universal_Class : DevBaseClass
	{
		/// <summary>
		/// Callback type for the end of polling. It is invoked from Exchange's finally block, so
		/// handlers run on the worker thread, not the UI thread.
		/// </summary>
		public delegate void AfterThread(Dev_Universal_Class Port);
		private AfterThread ThFinish=null;
		public ArrayList ParametersList=null;
		public Grid_Class InitGrid=null;
		/// <summary>
		/// Grids loaded from Grid1.xls, Grid2.xls and so on. Only parameters placed in these grids
		/// are read by Exchange.
		/// </summary>
		public ArrayList ParamGrid=new System.Collections.ArrayList();
		public Grid_Class AdjusterGrid=null;
		public Grid_Class OTKGrid=null;
		/// <summary>
		/// Pause between polling passes, in milliseconds. Exchange replaces 0 with 10.
		/// </summary>
		public int ExPeriod=300;
		/// <summary>
		/// Moment when the next polling pass is due. Exchange advances it at the start of each
		/// pass.
		/// </summary>
		public DateTime NextEx=DateTime.Now;
		public Image Picture=null;

		/// <summary>
		/// Cached device text, filled by TEXTRead and by a successful TEXTWrite.
		/// </summary>
		public string TEXT="";

		/// <summary>
		/// Builds an empty device, which CreateDevice then fills. DevPath is the folder named by
		/// the numeric Type; e.g. Type 12 gives ApplicationDIR\12.
		/// </summary>
		public Dev_Universal_Class(SerialPortClass ParentPort,string name,uint Model,ushort Type,byte Address)
		{
			ExchangeThread=null;
			LastErrMsg=new ArrayList();
			Picture=null;
			ThFinish=null;
			ExPeriod=300;
			NextEx=DateTime.Now;
			TEXT="";
			ParametersList=new ArrayList();
			ParamGrid=new System.Collections.ArrayList();
			OTKGrid=null;
			AdjusterGrid=null;
			Name=name;
			
			this.ParentPort = ParentPort;
			this.Model = (int)Model;
			this.Type=Type;
			DevPath=Constants.ApplicationDIR + "\\" + Type.ToString();
			this.Address = Address;
		}

		/// <summary>
		/// Calls ClearSerie on each parameter in ParametersList, including grouped ones.
		/// </summary>
		public void ClearAllDates()
		{
			foreach(Parameter_Class par in ParametersList)
				par.ClearSerie();
		}

		/// <summary>
		/// Returns false and changes nothing while ExchangeThread is still set. A new thread can
		/// start only after Exchange has cleared the field in its finally block.
		/// </summary>
		public bool StartExchange(AfterThread Finish)
		{
			if(ExchangeThread!=null)
				return false;

			ThFinish=Finish;
			ExchangeThread=new Thread(new ThreadStart(Exchange));
			ExchangeThread.Start();
			return true;
		}
		/// <summary>
		/// Opens the port, then wakes every 10 ms; when NextEx has passed, it walks all grids row
		/// by row and reads each exchangeable, enabled cell. It ends when StopEx is set, when one
		/// pass collects more than four errors, when opening fails, or on an exception. The finally
		/// block then closes the port, calls the finish callback and clears ExchangeThread.
		/// </summary>
		public void Exchange()
		{
			ArrayList ExErrors=new ArrayList();
			Parameter_Class Par=null;
			string ErrCode="";
			try
			{

				if(ExPeriod == 0)
					ExPeriod = 10; //Защита от дурака

				if(ParentPort.OpenPort())
				{
					while(!StopEx)
					{
						Thread.Sleep(10);
						if(NextEx<=DateTime.Now)
						{
							// NextEx is set before the pass runs, so a pass that takes longer than
							// ExPeriod is followed at once by the next one.
							NextEx=DateTime.Now.AddMilliseconds(ExPeriod);// Вычисляем время следующего чтения
			
							// The device lock is held for the whole pass, so ReadString and
							// WriteString calls from other threads wait until the pass ends.
							lock(this)
							{
								foreach(Grid_Class ParGrid in ParamGrid)
									for(int Row=0;Row<ParGrid.Grid.GetLength(0);Row++)
									{
										for(int Col=0;Col<ParGrid.Grid.GetLength(1);Col++)
										{
											if(StopEx)
												break;
											Par=(Parameter_Class)ParGrid.Grid[Row,Col];
											// An ExchangeSwitch cell whose BoolVal is false ends
											// the current row: cells to its right are skipped in
											// this pass.
											if(Par.Type==Parameter_Class.ParType.ExchangeSwitch && !Par.BoolVal)
												break;

											if(Par.Exchangeable&&Par.ExEnabled)
											{
												// ReadParam returns an empty string on success. Any
												// other text is kept as an error for this pass.
												ErrCode=Par.ReadParam();
												if(ErrCode!="")
													ExErrors.Add(ErrCode);
											}
											
										}
										if(StopEx)
											break;
									}
								// ExErrors is cleared after every pass, so this counts errors of
								// one pass. Five failed reads in a pass replace the log with a
								// single stop message and end the thread through the finally
								// block.
								if(ExErrors.Count>4)
								{
									LastErrMsg.Clear();
									LastErrMsg.Add(Constants.ExchangeErrStopText);
									return;
								}
								// Appends this pass's errors and drops the oldest entries so the
								// log keeps at most 100. E.g. 98 old plus 4 new entries drops 2.
								lock(LastErrMsg.SyncRoot)
								{
									LastErrMsg.AddRange(ExErrors);
									ExErrors.Clear();
									while(LastErrMsg.Count>100)
										LastErrMsg.RemoveAt(0);
								}
							} 
						}
					}
				}
			}
			catch(Exception exc)
			{
				// Any exception ends polling; its message is appended to the log.
				LastErrMsg.Add("Exchange " + Name + " thread error:  " + exc.Message);
				
			}
			finally
			{
				ParentPort.Close();
				if(ThFinish!=null)
					ThFinish(this);
				ExchangeThread=null;
			}
			return;
		}

		#region Register Interaction Block
		//-----------------------------------------------------------------------------------

		public string ReadFloat(ushort StartReg, ref float Val,string ValName)
		{
			unsafe
			{
				// If the port was closed, it is opened just for this call and closed right after
				// the transfer. A port that is already open, e.g. during polling, stays open.
				bool WasClosed=false;
				if(!ParentPort.Opened)
				{
					ParentPort.OpenPort();
					WasClosed = true;
				}

				// If the port still cannot be opened, the fixed code 247 is passed to DecryptError
				// to get the returned text.
				if(ParentPort.Opened)
				{
					byte ErrCode=0;
					// Function 03 read of two consecutive holding registers.
					ushort[] Result=ParentPort.ReadRegisters03(Address,StartReg,2,ref ErrCode);
					if(WasClosed)
						ParentPort.Close();
					// A reply with fewer than two registers leaves Val unchanged and still returns
					// success.
					if(Result !=null)
					{
						if( Result.Length >1)
						{
							// The first register is the high word. Result[1] fills the
							// lower-addressed half of tmp and Result[0] the upper half, which on a
							// little-endian machine gives the float. E.g. registers 0x3F80, 0x0000
							// give 1.0f.
							float tmp=0;
							ushort* p;
							p=(ushort*)&tmp;
							
							*p++=Result[1];
							*p=Result[0];
							
							Val=tmp;
						}
					}
					else
					{
						// A null result means the request failed. ErrCode is turned into text and
						// prefixed with the value name.
						return ValName + " - " + ParentPort.DecryptError(ErrCode);
					}
				}
				else
					return ParentPort.DecryptError(247);
				return "";
			} 
		}
		//-----------------------------------------------------------------------------------
		public string WriteFloat(ushort StartReg, float Val, ref float destVal, string ValName)
		{
			unsafe
			{
				bool WasClosed=false;
				if(!ParentPort.Opened)
				{
					ParentPort.OpenPort();
					WasClosed = true;
				}

				if(ParentPort.Opened)
				{


					byte ErrCode=0;
					ushort[] arr=new ushort[2];
					// Splits the float the same way ReadFloat joins it: the upper half goes to
					// arr[0] and the lower half to arr[1]. So 1.0f is sent as 0x3F80, 0x0000.
					float tmp=Val;
					ushort* p;
					p=(ushort*)&tmp;
					arr[1]=*p++;
					arr[0]=*p;
					// A single function 10 request writes both registers.
					bool wrOK=ParentPort.WriteRegisters10(Address,StartReg,2,arr,ref ErrCode);
					if(WasClosed)
						ParentPort.Close();
					if(!wrOK)
					{
						return ValName + " - " + ParentPort.DecryptError(ErrCode);
					}
					else
					{
						// destVal is updated only after the device accepted the write.
						destVal = Val;
					}
					return "";
				}
				else
					return ParentPort.DecryptError(247);
			} 
		}
		//-----------------------------------------------------------------------------------
		public string ReadUshort(ushort StartReg, ref ushort Val,string ValName)
		{
			unsafe
			{
				bool WasClosed=false;
				if(!ParentPort.Opened)
				{
					ParentPort.OpenPort();
					WasClosed = true;
				}

				if(ParentPort.Opened)
				{
					byte ErrCode=0;
					// Single-register function 03 read. On failure Val keeps its previous value.
					ushort[] Result=ParentPort.ReadRegisters03(Address,StartReg,1,ref ErrCode);
					if(WasClosed)
						ParentPort.Close();
					if(Result !=null)
					{
						if( Result.Length >0)
						{
							Val = Result[0];
						}
					}
					else
					{
						return ValName + " - " + ParentPort.DecryptError(ErrCode);
					}
				}
				else
					return ParentPort.DecryptError(247);
				return "";
			} 
		}
		//-----------------------------------------------------------------------------------
		public string WriteUshort(ushort StartReg, ushort Val, ref ushort destVal, string ValName)
		{
			unsafe
			{
				bool WasClosed=false;
				if(!ParentPort.Opened)
				{
					ParentPort.OpenPort();
					WasClosed = true;
				}

				if(ParentPort.Opened)
				{


					byte ErrCode=0;
					ushort[] arr=new ushort[1];
					arr[0]=Val;
					
					bool wrOK=ParentPort.WriteRegisters10(Address,StartReg,1,arr,ref ErrCode);
					if(WasClosed)
						ParentPort.Close();
					if(!wrOK)
					{
						return ValName + " - " + ParentPort.DecryptError(ErrCode);
					}
					else
					{
						destVal = Val;
					}
					return "";
				}
				else
					return ParentPort.DecryptError(247);
			} 
		}
		//-----------------------------------------------------------------------------------
		public string ReadSshort(ushort StartReg, ref short Val,string ValName)
		{
			unsafe
			{
				bool WasClosed=false;
				if(!ParentPort.Opened)
				{
					ParentPort.OpenPort();
					WasClosed = true;
				}

				if(ParentPort.Opened)
				{
					byte ErrCode=0;
					ushort[] Result=ParentPort.ReadRegisters03(Address,StartReg,1,ref ErrCode);
					if(WasClosed)
						ParentPort.Close();
					if(Result !=null)
					{
						if( Result.Length >0)
						{
							// The raw register is taken as two's complement; e.g. 0xFFFF becomes
							// -1.
							Val = (short)Result[0];
						}
					}
					else
					{
						return ValName + " - " + ParentPort.DecryptError(ErrCode);
					}
				}
				else
					return ParentPort.DecryptError(247);
				return "";
			} 
		}
		//-----------------------------------------------------------------------------------
		public string WriteSshort(ushort StartReg, short Val, ref short destVal, string ValName)
		{
			unsafe
			{
				bool WasClosed=false;
				if(!ParentPort.Opened)
				{
					ParentPort.OpenPort();
					WasClosed = true;
				}

				if(ParentPort.Opened)
				{
					byte ErrCode=0;
					ushort[] arr=new ushort[1];
					// Negative values go out as two's complement; e.g. -1 is sent as 0xFFFF.
					arr[0]=(ushort)Val;
					
					bool wrOK=ParentPort.WriteRegisters10(Address,StartReg,1,arr,ref ErrCode);
					if(WasClosed)
						ParentPort.Close();
					if(!wrOK)
					{
						return ValName + " - " + ParentPort.DecryptError(ErrCode);
					}
					else
					{
						destVal = Val;
					}
					return "";
				}
				else
					return ParentPort.DecryptError(247);
			} 
		}
		//-----------------------------------------------------------------------------------
		public string ReadString(ushort StartReg, ushort Length, ref string Val, string ValName)
		{
			lock(this)
			{
				bool WasClosed=false;
				if(!ParentPort.Opened)
				{
					ParentPort.OpenPort();
					WasClosed = true;
				}

				if(ParentPort.Opened)
				{
					byte ErrCode=0;
					// The port timeout is set to 500 for this read only and reset to 0 afterwards.
					ParentPort.ReadTimout=500;
					ushort[] Result=ParentPort.ReadRegisters03(Address,StartReg,Length,ref ErrCode);
					ParentPort.ReadTimout=0;
					if(WasClosed)
						ParentPort.Close();
					if(Result !=null)
					{
						Val="";
						// Each register gives two bytes, high byte first. E.g. 0x4142 yields 0x41,
						// 0x42, i.e. "AB" in ASCII-compatible code pages.
						byte[] res = new byte[Result.Length*2];
						byte resIndex=0;
						foreach(ushort reg in Result)
						{
							res[resIndex]=(byte)((reg & 0xff00)>>8);
							resIndex++;
							res[resIndex]=(byte)((reg & 0x00ff));
							resIndex++;
						}
						// Decoded with the system default encoding. Padding spaces written by
						// WriteString are not trimmed.
						Val=System.Text.Encoding.Default.GetString(res);
					}
					else
					{
						return ValName + " - " + ParentPort.DecryptError(ErrCode);
					}
				}
				else
					return ParentPort.DecryptError(247);
				return "";
			}
		}
		//-----------------------------------------------------------------------------------
		public string WriteString(ushort StartReg, string Val, ushort count, ref string destVal, string ValName)
		{
			lock(this)
			{
				bool WasClosed=false;
				if(!ParentPort.Opened)
				{
					ParentPort.OpenPort();
					WasClosed = true;
				}

				if(ParentPort.Opened)
				{
					string str = Val;
					// Cuts the text to two characters per register. E.g. count 8 keeps at most 16
					// characters.
					while (str.Length > count*2)
						str = str.Substring(0,count*2);

					// Padding to 16 characters means at least eight registers are written, even
					// when count is smaller.
					while(str.Length < 16) //Мин.длина работы с Modbus
						str += " ";


					// With an odd length the last character is dropped; e.g. 17 characters give 8
					// registers.
					int WrCount = str.Length>>1; // вычисляем нужное число регистров
					byte	ErrCode=0;

					int i=0;
					ushort[] Regs=new ushort[WrCount]; //собираем байты в короткие регистры
					
					byte[] bytes=System.Text.Encoding.Default.GetBytes(str);
					for (int j=0;j<WrCount;j++)
					{
						// Packs each pair of bytes high byte first, the same order ReadString
						// unpacks.
						Regs[j] = (ushort)( (bytes[i]<<8) | bytes[i+1]);
						i +=2;
					}
					bool wrOK=ParentPort.WriteRegisters10(Address,StartReg,(ushort)WrCount,Regs,ref ErrCode);
					if(WasClosed)
						ParentPort.Close();
					if(!wrOK)
					{
						return ValName + " - " + ParentPort.DecryptError(ErrCode);
					}

					// destVal receives the caller's original text, not the cut or padded one.
					destVal = Val;

					return "";
				}
				else
					return ParentPort.DecryptError(247);
			}
		}

		#endregion

		public string TEXTRead()
		{
			// The text occupies 8 registers starting at 1038, i.e. up to 16 characters.
			return ReadString(1038,8,ref TEXT,"TEXT");
		}

		public string TEXTWrite(string Val)
		{
			return WriteString(1038,Val,8,ref TEXT,"TEXT(WR)");
		}


		/// <summary>
		/// Writes 1 to command register 1048, then polls the same register every 500 ms, up to 20
		/// times (about 10 s), until it stops reading 1.
		/// </summary>
		public string GoRESET()
		{

			bool WasClosed=false;
			if(!ParentPort.Opened)
			{
				ParentPort.OpenPort();
				WasClosed = true;
			}
			if(!ParentPort.Opened)
				return "Ошибка открытия порта!";
			byte ErrCode=0;
			ushort[] arr=new ushort[1];
			arr[0]=1; //сброс
	    	bool wrOk = ParentPort.WriteRegisters10(Address,1048,1,arr,ref ErrCode);
			ushort ready=1;
			if(wrOk)
			{
				for(int i=0;i<20;i++) //20 - это чтобы не было вечного цикла
				{
					Thread.Sleep(500);
					// The read's error text is ignored. If a read fails, ready keeps its previous
					// value and polling continues.
					ReadUshort(1048,ref ready,"");
					if(ready != 1) //ready=0 - сброс закончен. 1 - идёт сброс. 2 - непредвиденный сбой
						break;
				}
			}

			// The port is closed only after polling, so the write and all reads use one opening.
			if(WasClosed)
				ParentPort.Close();

			if(!wrOk) //если Тру, то всё отправилось на устр-во. Если нет, то ошибка MODBUS
				return "GoRESET(wr) - " + ParentPort.DecryptError(ErrCode);
			if(ready == 0) //ready=0 - сброс закончен. 1 - идёт сброс. 2 - непредвиденный сбой
				return "Устройство перезапущено.";
			// Reached when ready still reads 1 after 20 polls or holds any value other than 0,
			// such as 2.
			return "Ошибка перезапуска.";
		}

		public string GoBLINK()
		{

			bool WasClosed=false;
			if(!ParentPort.Opened)
			{
				ParentPort.OpenPort();
				WasClosed = true;
			}
			if(!ParentPort.Opened)
				return "Ошибка открытия порта!";
			byte ErrCode=0;
			ushort[] arr=new ushort[1];
			arr[0]=1; //Мигнуть
			// Single write to register 1046 with no completion polling.
			bool wrOk = ParentPort.WriteRegisters10(Address,1046,1,arr,ref ErrCode);
			if(WasClosed)
				ParentPort.Close();
			if(!wrOk) 
				return "GoBLINK(wr) - " + ParentPort.DecryptError(ErrCode);
			return "Модуль мигает.";
		}

		/// <summary>
		/// Same write-then-poll sequence as GoRESET, on register 1051. A failed write is reported
		/// as the function being unsupported instead of with the MODBUS error text.
		/// </summary>
		public string GoDEFAULT_SET()
		{

			bool WasClosed=false;
			if(!ParentPort.Opened)
			{
				ParentPort.OpenPort();
				WasClosed = true;
			}
			if(!ParentPort.Opened)
				return "Ошибка открытия порта!";
			byte ErrCode=0;
			ushort[] arr=new ushort[1];
			arr[0]=1; //установить заводские
			bool wrOk = ParentPort.WriteRegisters10(Address,1051,1,arr,ref ErrCode);
			ushort ready=1;
			if(wrOk)
			{
				for(int i=0;i<20;i++) //20 - цикл ожидания конца операции
				{
					Thread.Sleep(500);
					ReadUshort(1051,ref ready,"");
					if(ready != 1) //ready=0 - готово. 1 - идёт установка. 2 - непредвиденный сбой
						break;
				}
			}

			if(WasClosed)
				ParentPort.Close();

			if(!wrOk) 
				return "Данный прибор не поддерживает эту функцию.";
			if(ready == 0) //ready=0 - готово. 1 - идёт установка. 2 - непредвиденный сбой
				return "Заводские установки записаны.";
			return "Ошибка.";
		}

		/// <summary>
		/// Only reads register 1052: 1 means the coefficients match, any other value means they
		/// differ. A read error is reported as the function being unsupported.
		/// </summary>
		public string GoVERIFY_CLB()
		{

			bool WasClosed=false;
			if(!ParentPort.Opened)
			{
				ParentPort.OpenPort();
				WasClosed = true;
			}
			if(!ParentPort.Opened)
				return "Ошибка открытия порта!";
			
			ushort Result = 0;
			string rStr = ReadUshort(1052,ref Result,"");
			if(WasClosed)
				ParentPort.Close();

			if(rStr != "") 
				return "Данный прибор не поддерживает эту функцию.";
			if(Result != 1)
				return "Коэффициенты не совпадают.";
			return "Коэффициенты совпадают.";
		}

		/// <summary>
		/// Write-then-poll sequence on register 1053. A failed write is reported as the function
		/// being unsupported.
		/// </summary>
		public string GoRESTORE_CLB()
		{

			bool WasClosed=false;
			if(!ParentPort.Opened)
			{
				ParentPort.OpenPort();
				WasClosed = true;
			}
			if(!ParentPort.Opened)
				return "Ошибка открытия порта!";
			byte ErrCode=0;
			ushort[] arr=new ushort[1];
			arr[0]=1; //Загрузка коэффициентов
	    	bool wrOk = ParentPort.WriteRegisters10(Address,1053,1,arr,ref ErrCode);
			ushort ready=1;
			if(wrOk)
			{
				for(int i=0;i<20;i++) //20 - это чтобы не было вечного цикла
				{
					Thread.Sleep(500);
					ReadUshort(1053,ref ready,"");
					if(ready != 1) //ready=0 - сброс закончен. 1 - идёт сброс. 2 - непредвиденный сбой
						break;
				}
			}

			if(WasClosed)
				ParentPort.Close();

			if(!wrOk) //если Тру, то всё отправилось на устр-во. Если нет, то ошибка MODBUS
				return "Данный прибор не поддерживает эту функцию.";
			if(ready == 0) //ready=0 - сброс закончен. 1 - идёт сброс. 2 - непредвиденный сбой
				return "Калибровочные коэффициенты восстановлены.";
			return "Ошибка восстановления коэффициентов.";
		}

		/// <summary>
		/// Parameters marked Grupped are skipped. The texts returned by the others are concatenated
		/// in list order.
		/// </summary>
		public string InvalidateParameters()
		{
			string Result="";
			foreach(Parameter_Class par in ParametersList)
				if(!par.Grupped)
					Result+=par.InvalidateParam();
			return Result;
		}

		/// <summary>
		/// Linear search by ShortName. The first match wins when names repeat; null is returned
		/// when none matches.
		/// </summary>
		public Parameter_Class GetParameterByName(string ParName)
		{
			foreach(Parameter_Class par in ParametersList)
				if(par.ShortName==ParName)
					return par;
			return null;
		}

		/// <summary>
		/// Write-then-poll sequence on register 1055. A failed write returns the decoded MODBUS
		/// error.
		/// </summary>
		public string GoINIT_ALL()
		{

			bool WasClosed=false;
			if(!ParentPort.Opened)
			{
				ParentPort.OpenPort();
				WasClosed = true;
			}
			if(!ParentPort.Opened)
				return "Ошибка открытия порта!";
			byte ErrCode=0;
			ushort[] arr=new ushort[1];
			arr[0]=1; //Инициализировать
			bool wrOk = ParentPort.WriteRegisters10(Address,1055,1,arr,ref ErrCode);

			ushort	ready = 1;
			if(wrOk)
			{
				for(int i=0;i<20;i++) //20 - цикл ожидания конца операции
				{
					Thread.Sleep(500);
					ReadUshort(1055,ref ready,"");
					if(ready != 1) //ready=0 - готово. 1 - идёт установка. 2 - непредвиденный сбой
						break;
				}
			}

			if(WasClosed)
				ParentPort.Close();

			if(!wrOk) 
				return "GoINIT_ALL(wr) - " + ParentPort.DecryptError(ErrCode);
			if(ready == 0) //ready=0 - готово. 1 - идёт установка. 2 - непредвиденный сбой
				return "Параметры инициализированы.";
			return "Ошибка инициализации.";
		}

		/// <summary>
		/// Write-then-poll sequence on register 1054.
		/// </summary>
		public string GoSAVE_CLB()
		{

			bool WasClosed=false;
			if(!ParentPort.Opened)
			{
				ParentPort.OpenPort();
				WasClosed = true;
			}
			if(!ParentPort.Opened)
				return "Ошибка открытия порта!";
			byte ErrCode=0;
			ushort[] arr=new ushort[1];
			arr[0]=1; 
			bool wrOk = ParentPort.WriteRegisters10(Address,1054,1,arr,ref ErrCode);
			ushort	ready = 1;
			if(wrOk)
			{
				for(int i=0;i<20;i++) //20 - цикл ожидания конца операции
				{
					Thread.Sleep(500);
					ReadUshort(1054,ref ready,"");
					if(ready != 1) //ready=0 - готово. 1 - идёт установка. 2 - непредвиденный сбой
						break;
				}
			}
			

			if(WasClosed)
				ParentPort.Close();

			if(!wrOk) 
				return "SAVE_CLB(wr) - " + ParentPort.DecryptError(ErrCode);
			if(ready == 0) 
				return "Резервная копия калибровочных коэффициентов создана успешно.";
			return "Ошибка cоздания резервной копии калибровочных коэфф.";
		}

		/// <summary>
		/// Expects the layout SaveToFile writes: a fixed header line, the device Type, then each
		/// parameter's data in ParametersList order. The file must therefore come from a device
		/// with the same Device.xls rows.
		/// </summary>
		public bool LoadFile(string PrjFile)
		{
			string uslovie="";
			ushort typ=0;
			try
			{
				FileInfo fi=new FileInfo(PrjFile);
				if(!fi.Exists)
				{
					MessageBox.Show(Constants.ErrorCaption,Constants.ErrorCaption);
					return false;
				}

				using(StreamReader sr=fi.OpenText())
				{
					uslovie= sr.ReadLine();
					// A non-numeric second line throws and is reported by the catch below.
					typ = Convert.ToUInt16(sr.ReadLine());
					if(uslovie!="Zalvorio modbus_config project file" || typ!=this.Type )
					{
						MessageBox.Show("Неверный формат файла. Файл повреждён или принадлежит другому типу прибора.",Constants.ErrorCaption);
						return false;
					}
					foreach(Parameter_Class par in ParametersList)
					{
						par.LoadFile(sr);
					}
				}

			}
			catch(Exception exc)
			{
				MessageBox.Show(Constants.ErrorCaption + ": " + exc.Message,Constants.ErrorCaption);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Replaces any existing file. It writes the header line, the Type, then lets each
		/// parameter write its own data in list order.
		/// </summary>
		public bool SaveToFile(string PrjFile)
		{
			try
			{
				FileInfo fi=new FileInfo(PrjFile);
				if(fi.Exists)
					fi.Delete();

				using(StreamWriter sw=new StreamWriter(fi.Create()))
				{
					sw.WriteLine("Zalvorio modbus_config project file");
					sw.WriteLine(Type.ToString());
					foreach(Parameter_Class par in ParametersList)
					{
						par.SaveToFile(sw);
					}
				}

			}
			catch(Exception exc)
			{
				MessageBox.Show(Constants.ErrorCaption + ": " + exc.Message,Constants.ErrorCaption);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Builds a device from the folder ApplicationDIR\DevType. It returns null when the folder,
		/// Device.xls or its first sheet is missing. Then it loads InitGrid.xls, the numbered
		/// grids, OTKGrid.xls, AdjusterGrid.xls and image.jpg. On any exception it returns a device
		/// without parameters.
		/// </summary>
		public static Dev_Universal_Class CreateDevice(SerialPortClass ParentPort,uint Model, ushort DevType,byte Address)
		{
			Dev_Universal_Class NewDev=null;
			Parameter_Class NewPar=null;
			string ErrPath="";
			string FileName="";
			byte tmpSt=0;
			try
			{
				string DevPath=Constants.ApplicationDIR + "\\" + DevType.ToString();
				if(!Directory.Exists(DevPath))
					return null;

				FileName="Device.xls";
				ErrPath=DevPath + "\\"  + FileName;
				if(!System.IO.File.Exists(ErrPath))							
					return null;

				C1XLBook book =new C1XLBook();
				book.Load(ErrPath);
				if(book.Sheets.Count>0)
				{
					XLSheet sheet;
					sheet=book.Sheets[0];

					ushort	ty=0;
					Parameter_Class.ParType ttr=Parameter_Class.ParType.None;
					Parameter_Class.SecurityEnum TmpSec=Parameter_Class.SecurityEnum.None;
					Parameter_Class LastPar=null;

					ushort StartReg=0,Ro=0, wcount = 0;
					string Rw="1";
					string opts="";

					ushort BtnVal=1;
					ushort AddedVal=0;
					ushort NegValue=0;
					bool IsBuf=false;
					bool HexTxBx=false;
					bool AfterRefresh=false;
					Parameter_Class.CommandType RWcmd=Parameter_Class.CommandType.Cmd0310;
					bool oneReadOnly = false;
					ArrayList refParam = new ArrayList();
					bool Wait=false;
					// Cell A1 gives the device name. Parameter rows start at row 1 and end at the
					// first row with an empty first column.
					NewDev=new Dev_Universal_Class(ParentPort,sheet[0,0].Text,Model,DevType,Address);
					for(int i=1; sheet[i,0].Value!=null; i++)
					{
						// Row columns: 0 start register, 1 short name, 2 full name, 3 type code, 4
						// read-only flag, 5 list text, 6 options, 7 bit count. Conversion status
						// is ignored.
						StartReg=(ushort)NewDev.StrToInt(sheet[i,0].Text,out tmpSt);
						string TmpName=sheet[i,1].Value.ToString();
						string TmpFullName; 
						TmpFullName=sheet[i,2].Text;
						TmpFullName=TmpFullName + " (" + TmpName + ")";
						ty=(ushort)NewDev.StrToInt(sheet[i,3].Text, out tmpSt);
						Ro=(ushort)NewDev.StrToInt(sheet[i,4].Text,out tmpSt);

						wcount = (ushort)NewDev.StrToInt(sheet[i,7].Text,out tmpSt);
						// Rw keeps its value from the last list row (initially "1"), since only
						// type 3 rows assign it.
						if(ty==3)//list
							Rw=sheet[i,5].Text;
						
						// Option state is reset for each row before column 6 is parsed.
						TmpSec=Parameter_Class.SecurityEnum.None;
						RWcmd = Parameter_Class.CommandType.Cmd0310;
						BtnVal=1; AddedVal=0; NegValue=0; oneReadOnly=false;
						IsBuf=false;HexTxBx=false;AfterRefresh=false;
						Wait =false;
						refParam.Clear();

						// Options are tokens each ended by '-': the first character selects the
						// option and the rest is its argument. E.g. "A5-S-$Flow-" gives AddedVal
						// 5, Adjuster security and a refresh link to Flow. Parsing stops at a
						// token without a closing '-' or at an empty token.
						opts=sheet[i,6].Text;
						if(opts!=null)
						{
							for(int j=0;opts.Length>j;)
							{
								int m=opts.IndexOf('-',j);
								if(m<=j)
									break;
								else
								{
									// For button rows (type 6) the whole first token is the button
									// value; e.g. "5-" gives BtnVal 5.
									if(j==0 && ty==6)
										BtnVal=ushort.Parse(opts.Substring(0,m));
									else switch (opts[j])
									{
										case 'K':
											RWcmd = Parameter_Class.CommandType.Cmd010F;
											break;
										case 'H':
											HexTxBx=true;
											break;
										case 'A':
											AddedVal=ushort.Parse(opts.Substring(j+1,m-j-1));
											break;
										case 'S':
											TmpSec=Parameter_Class.SecurityEnum.Adjuster;
											break;
										case 'D':
											TmpSec=Parameter_Class.SecurityEnum.OTK;
											break;
										case 'N':
											NegValue=ushort.Parse(opts.Substring(j+1,m-j-1));
											break;
										case 'R':
											AfterRefresh=true;
											break;
										case '$':
											IsBuf=true;
											// '$' names are looked up only among rows already
											// added, so the referenced parameter must appear
											// earlier in the sheet.
											refParam.Add(opts.Substring(j+1,m-j-1));
											break;
										case 'W':
											Wait=true;
											break;
									}
									j=m+1;
								}

							}
						}


						// Codes 1 to 23 map to parameter kinds, with 7 to 22 being bit1 to bit16.
						// Any other code becomes Ushort.
						switch (ty)
						{
							case 1:
								ttr=Parameter_Class.ParType.Float;
								break;
							case 2:
								ttr=Parameter_Class.ParType.Ushort;
								break;
							case 3:
								ttr=Parameter_Class.ParType.List;
								break;
							case 4:
								ttr=Parameter_Class.ParType.String;
								break;
							case 5:
								ttr=Parameter_Class.ParType.Bool;
								break;
							case 6:
								ttr=Parameter_Class.ParType.GoGoBtn;
								break;
							case 7:
								ttr=Parameter_Class.ParType.bit1;
								break;
							case 8:
								ttr=Parameter_Class.ParType.bit2;
								break;
							case 9:
								ttr=Parameter_Class.ParType.bit3;
								break;
							case 10:
								ttr=Parameter_Class.ParType.bit4;
								break;
							case 11:
								ttr=Parameter_Class.ParType.bit5;
								break;
							case 12:
								ttr=Parameter_Class.ParType.bit6;
								break;
							case 13:
								ttr=Parameter_Class.ParType.bit7;
								break;
							case 14:
								ttr=Parameter_Class.ParType.bit8;
								break;
							case 15:
								ttr=Parameter_Class.ParType.bit9;
								break;
							case 16:
								ttr=Parameter_Class.ParType.bit10;
								break;
							case 17:
								ttr=Parameter_Class.ParType.bit11;
								break;
							case 18:
								ttr=Parameter_Class.ParType.bit12;
								break;
							case 19:
								ttr=Parameter_Class.ParType.bit13;
								break;
							case 20:
								ttr=Parameter_Class.ParType.bit14;
								break;
							case 21:
								ttr=Parameter_Class.ParType.bit15;
								break;
							case 22:
								ttr=Parameter_Class.ParType.bit16;
								break;
							case 23:
								ttr=Parameter_Class.ParType.Sshort;
								break;
							default: ttr=Parameter_Class.ParType.Ushort;
								break;
						}

						NewPar=new Parameter_Class(NewDev,TmpFullName,TmpName,ttr,StartReg,Rw);
						NewPar.Name = sheet[i,2].Text;
						NewPar.ReadOnly=Ro==1;
						NewPar.BtnValue=BtnVal;
						NewPar.AddedValue=AddedVal;
						NewPar.NegateValue=NegValue;
						NewPar.HEXedited=HexTxBx;
						NewPar.Security=TmpSec;
						NewPar.AfterRefresh=AfterRefresh;
						NewPar.RefreshOne = IsBuf;
						NewPar.bitsCount = wcount;
						NewPar.RWcommand=RWcmd;
						Parameter_Class tmpPar=null;
						foreach (string st in refParam)
						{
							tmpPar = NewDev.GetParameterByName(st);
							if(tmpPar!=null)
								NewPar.RefreshablePar.Add(tmpPar);
						}
						NewPar.Wait = Wait;
						NewDev.ParametersList.Add(NewPar);

						
						// A row with the same start register as the current group head joins its
						// Claster and is marked Grupped. Rows of type 6 to 22 always start a new
						// head. E.g. two Float rows at register 100 form one group, while a bit1
						// row at 100 starts its own.
						if(LastPar!=null)
						{
							if(NewPar.StartReg!=LastPar.StartReg || ty >5 && ty<23) 
								LastPar=NewPar;
							else
							{
								LastPar.Claster.Add(NewPar);
								NewPar.Grupped=true;
							}
						}
						else 
							LastPar=NewPar;
						
					}
				}
				else
					return null;

				FileName="InitGrid.xls";
				ErrPath=DevPath + "\\"  + FileName;

				// The grid object is created even when the file is absent; its Grid then stays
				// null.
				NewDev.InitGrid=new Grid_Class(NewDev,ErrPath);

				// Numbered grids load from Grid1.xls upward until the first missing number, at
				// most Grid99.xls. If Grid3.xls is missing, Grid4.xls and later are not loaded.
				for(int i=1;i<100;i++)
				{
					FileName="Grid" + i.ToString() + ".xls";
					ErrPath=DevPath + "\\"  + FileName;
					if(!System.IO.File.Exists(ErrPath))							
						break;
					NewDev.AddGrid(ErrPath);
				}

				FileName="OTKGrid.xls";
				ErrPath=DevPath + "\\"  + FileName;
					// The OTK and adjuster grids exist as objects even without their files, with a
					// null Grid.
					NewDev.OTKGrid=new Grid_Class(NewDev,ErrPath);

				FileName="AdjusterGrid.xls";
				ErrPath=DevPath + "\\"  + FileName;	
					NewDev.AdjusterGrid=new Grid_Class(NewDev,ErrPath);

				FileName="image.jpg";
				ErrPath=DevPath + "\\"  + FileName;	
				if(System.IO.File.Exists(ErrPath))
					NewDev.Picture=Image.FromFile(ErrPath);
				return NewDev;
			}
			catch(Exception exc)
			{
				// The returned device's name carries the file being processed and the error text,
				// so the caller can show which file failed.
				return new Dev_Universal_Class(ParentPort,FileName + ": " + exc.Message,Model,DevType,Address);
			}
		}

		public void AddGrid(string fileName)
		{
			Grid_Class newgrid = new Grid_Class(this,fileName);
			// Appends to the list that Exchange walks on each pass.
			ParamGrid.Add(newgrid);
		}
		
	}

	/// <summary>
	/// A rectangular layout loaded from one spreadsheet. Every cell holds a Parameter_Class, either
	/// a device parameter or a placeholder of type None.
	/// </summary>
	public class Grid_Class
	{
		public Parameter_Class[,] Grid=null;
		public int[] ColWidth=null;
		public string Name="";
		public Dev_Universal_Class ParentDevice;

		public Grid_Class(Dev_Universal_Class ParentDevice,string fileName)
		{
			this.ParentDevice = ParentDevice;
			FillGrid(fileName);
		}

		/// <summary>
		/// Row 0 holds the row count (A), the column count (B) and the name (E); row 1 holds the
		/// column widths; cells start at row 2. An empty cell becomes a blank, '#' a text label,
		/// and '&gt;' an exchange switch. A '$' prefix marks the parameter as polled, '&amp;' as
		/// polled and graphed.
		/// </summary>
		public void FillGrid(string fileName)
		{
			if(System.IO.File.Exists(fileName))
			{
				Parameter_Class NewPar=null;
				string ParNameInXLS="";
				string Rule ="";
				int Rows=0, Cols=0;
				byte stat=0;

				C1XLBook book=new C1XLBook();
				book.Load(fileName);
				if(book.Sheets.Count>0)
				{
					XLSheet sheet =book.Sheets[0];
					Rows=ParentDevice.StrToInt(sheet[0,0].Text, out stat);
					Cols=ParentDevice.StrToInt(sheet[0,1].Text, out stat);
					Name= sheet[0,4].Text;
					ColWidth=new int[Cols];
					for(int j=0; j<Cols; j++ )
						ColWidth[j]=ParentDevice.StrToInt(sheet[1,j].Text, out stat);
					Grid=new Parameter_Class[Rows,Cols];
					for(int i=0; i<Rows; i++ )
						for(int j=0; j<Cols; j++ )
						{			
							ParNameInXLS=sheet[i+2,j].Text;
							if(ParNameInXLS=="")									
								Grid[i,j]=new Parameter_Class(ParentDevice,"","",Parameter_Class.ParType.None,0,"");
							else if(ParNameInXLS[0]=='#')
								Grid[i,j]=new Parameter_Class(ParentDevice,ParNameInXLS.Remove(0,1),"",Parameter_Class.ParType.None,0,"");
							else if(ParNameInXLS[0]=='>')
							{
								NewPar=new Parameter_Class(ParentDevice,"","",Parameter_Class.ParType.ExchangeSwitch,0,"");
								// ">0" turns the switch off, so Exchange skips the rest of that
								// row. ">" or any other second character keeps the constructor's
								// BoolVal.
								if ( ParNameInXLS.Length > 1 )
									if ( ParNameInXLS.Remove(0,1)[0] == '0' )
											NewPar.BoolVal=false;
								Grid[i,j]=NewPar;
							}
							else
							{
								Rule ="";
								if(ParNameInXLS[0]=='$')
								{
									Rule="$";
									ParNameInXLS = ParNameInXLS.Remove(0,1);
								}
								
								// "$&Name" is accepted, and the later '&' wins, so the parameter
								// is also graphed.
								if(ParNameInXLS[0]=='&')
								{
									Rule="&";
									ParNameInXLS = ParNameInXLS.Remove(0,1);
								}

								NewPar=ParentDevice.GetParameterByName(ParNameInXLS);
								// An unknown name becomes a visible placeholder that keeps the
								// name as its short name.
								if(NewPar==null)
									Grid[i,j]=new Parameter_Class(ParentDevice,"Неверно задан",ParNameInXLS,Parameter_Class.ParType.None,0,"");

								else
								{
									// The cell shares the object from ParametersList. Flags set
									// here change the device's parameter, and a parameter polled
									// in two grids is read twice per pass.
									Grid[i,j]=NewPar;
									switch (Rule)
									{
										case "$":
											NewPar.Exchangeable=true;
											break;
										case "&":
											NewPar.Exchangeable=true;
											NewPar.GraphExchangeable=true;
											break;

									}
								}
							}
						}
				}
			}
		}

	}
}
