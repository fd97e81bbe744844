/*
 * Handles the main form's toolbar commands, the chart's mouse readout, form closing and the time
 * tab. Toolbar clicks are dispatched by tool key. Help and about work without a device. Project
 * load and save, and all chart tools, act on the device in LastDevTab and on the shared uniChart.
 * Entering the time tab reads the PC real-time clock through the WinIo port functions, sets the
 * Windows local time from it and starts TimeTimer. While the tab is shown, TimeTimer reads the
 * device clock parameters and shows the PC–device difference, and TimeSyncBtn writes the PC time
 * into those six parameters.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms; 
using System.Diagnostics;
using System.Globalization;
using System.IO;
using C1.Win.C1FlexGrid;
using C1.Win.C1Chart;

namespace MODBUS_config
{
	public partial class MainForm : Form
	{
		#region ----------> Toolbars buttons handler <----------
		/// <summary>
		/// Tool keys are distinct, so at most one branch acts per click, even where a branch does
		/// not return.
		/// </summary>
		private void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			Dev_Universal_Class CurrDev = null;

			// кнопка справки "Help"
			if (e.Tool.Key == "HelpmenuBtn")
			{
				// The help file is opened through the shell only when it exists in the application
				// folder; otherwise the click does nothing.
				if(File.Exists(Constants.ApplicationDIR + "\\MODBUS.chm"))
				{
					Process.Start(Constants.ApplicationDIR + "\\MODBUS.chm");
				}
				return;
			}
			// кнопка справки "О программе"
			if (e.Tool.Key == "AboutMBtn")
			{
				AboutWindow.Show("Copyright © 2017 НПП 'Тестприбор' by Ivan Petrov\n ver. 2.01.0015u, date 17.06.2024");
				return;
			}

			// кнопка Считать конфигурацию из файла
			if (e.Tool.Key == "LoadBtn")
			{
				// Project files belong to a device, so without a selected device tab the command
				// is refused with a log entry and a message box.
				if(LastDevTab == null)
				{
					AddLogMsg(Constants.WarningCaption + " " + Constants.OpenSetErrText);
					MessageBox.Show(Constants.OpenSetErrText, Constants.WarningCaption, MessageBoxButtons.OK);
					return;
				}
				CurrDev = LastDevTab.Tag as Dev_Universal_Class;
				OpenFileDialog.Filter = "Project (*.prj)|*.prj";
				OpenFileDialog.DefaultExt = "xls";
				// The suggested name is the device name in the application folder with a .prj
				// extension.
				OpenFileDialog.FileName = Constants.ApplicationDIR + "\\" + CurrDev.Name + ".prj";
				OpenFileDialog.CheckPathExists = true;
				OpenFileDialog.RestoreDirectory = false;
				OpenFileDialog.ValidateNames = true;
				if(OpenFileDialog.ShowDialog(this) == DialogResult.OK)
				{
					CurrDev.LoadFile(OpenFileDialog.FileName);			
					// The channels tab is rebuilt so it shows what LoadFile read into the device.
					ReFreshChannalsTab(CurrDev);
				}			
				return;
			}
			// кнопка Сохранить конфигурацию в файл
			if (e.Tool.Key == "SaveBtn") 
			{
				if(LastDevTab == null)
				{
					AddLogMsg(Constants.WarningCaption + " " + Constants.SaveSetErrText);
					MessageBox.Show(Constants.SaveSetErrText, Constants.WarningCaption, MessageBoxButtons.OK);
					return;
				}
				CurrDev = LastDevTab.Tag as Dev_Universal_Class;
				SaveFileDialog.Filter = "Project (*.prj)|*.prj";
				SaveFileDialog.DefaultExt = "xls";
				SaveFileDialog.FileName = Constants.ApplicationDIR + "\\" + CurrDev.Name + ".prj";
				SaveFileDialog.OverwritePrompt = true;
				SaveFileDialog.CheckPathExists = true;
				SaveFileDialog.RestoreDirectory = false;
				SaveFileDialog.ValidateNames = true;
				if(SaveFileDialog.ShowDialog(this) == DialogResult.OK)
				{
					CurrDev.SaveToFile(SaveFileDialog.FileName);
				}			
				return;
			}

			// кнопка Свойства лог-файла
			if (e.Tool.Key == "LOGTool") 
			{
				LogPropWindow.ShowForm();
				return;
			}

			// Chart tools act only while a device tab is selected; otherwise their clicks are
			// ignored.
			if(LastDevTab != null)
			{
				C1.Win.C1Chart.C1Chart Chart = uniChart;
				// кнопка сглаживания графика
				if(e.Tool.Key == "AntiAliasTool")
				{
					Chart.UseAntiAliasedGraphics = (e.Tool as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked;
					return;
				}
				// кнопка показать, скрыть параметры графика
				if(e.Tool.Key == "LegendTool")
				{
					Chart.Legend.Visible = (e.Tool as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked;
					return;
				}
				// кнопка развернуть/свернуть график
				if(e.Tool.Key == "sAlignVisTool")
				{
					Chart.ChartArea.Inverted = (e.Tool as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked;
					return;
				}

				// Zooming, SqZoom and Pan are mutually exclusive: checking one unchecks the other
				// two, and the chosen mode's interaction action gets Keys.None so a plain mouse
				// drag performs it, while the others move to Control, Shift or Alt. Unchecking
				// restores the default: action 0 plain, 1 Control, 2 Shift, 3 Alt.
				if(e.Tool.Key == "ZoomingTool")
				{
					if((e.Tool as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked)
					{
						(this.uToolbars.Tools["SqZoomTool"] as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = false;
						(this.uToolbars.Tools["PanTool"] as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = false;
						// Action 1 becomes the plain-drag action and action 0, the default plain
						// one, moves to Control.
						Chart.Interaction.Actions[0].Modifier = Keys.Control;
						Chart.Interaction.Actions[1].Modifier = Keys.None;
						Chart.Interaction.Actions[2].Modifier = Keys.Shift;
						Chart.Interaction.Actions[3].Modifier = Keys.Alt;
					}
					else
					{
						Chart.Interaction.Actions[0].Modifier = Keys.None;
						Chart.Interaction.Actions[1].Modifier = Keys.Control;
						Chart.Interaction.Actions[2].Modifier = Keys.Shift;
						Chart.Interaction.Actions[3].Modifier = Keys.Alt;
					}
				}

				if(e.Tool.Key == "SqZoomTool")
				{
					if((e.Tool as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked)
					{
						(this.uToolbars.Tools["ZoomingTool"] as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = false;
						(this.uToolbars.Tools["PanTool"] as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = false;
						// Actions 3 and 0 swap modifiers, so action 3 runs on a plain drag and
						// action 0 needs Alt.
						Chart.Interaction.Actions[0].Modifier = Keys.Alt;
						Chart.Interaction.Actions[1].Modifier = Keys.Control;
						Chart.Interaction.Actions[2].Modifier = Keys.Shift;
						Chart.Interaction.Actions[3].Modifier = Keys.None;
					}
					else
					{
						Chart.Interaction.Actions[0].Modifier = Keys.None;
						Chart.Interaction.Actions[1].Modifier = Keys.Control;
						Chart.Interaction.Actions[2].Modifier = Keys.Shift;
						Chart.Interaction.Actions[3].Modifier = Keys.Alt;
					}
				}

				if(e.Tool.Key == "PanTool")
				{
					if((e.Tool as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked)
					{
						(this.uToolbars.Tools["ZoomingTool"] as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = false;
						(this.uToolbars.Tools["SqZoomTool"] as Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = false;
						// Actions 2 and 0 swap modifiers, so action 2 runs on a plain drag and
						// action 0 needs Shift.
						Chart.Interaction.Actions[0].Modifier = Keys.Shift;
						Chart.Interaction.Actions[1].Modifier = Keys.Control;
						Chart.Interaction.Actions[2].Modifier = Keys.None;
						Chart.Interaction.Actions[3].Modifier = Keys.Alt;
					}
					else
					{
						Chart.Interaction.Actions[0].Modifier = Keys.None;
						Chart.Interaction.Actions[1].Modifier = Keys.Control;
						Chart.Interaction.Actions[2].Modifier = Keys.Shift;
						Chart.Interaction.Actions[3].Modifier = Keys.Alt;
					}
				}

				if(e.Tool.Key == "sZoomAllTool")
				{
					SuperZoomAll(Chart);
					return;
				}

				if(e.Tool.Key == "XautoMaxtool")
				{
					// Only the X maximum goes back to automatic; the X minimum and both Y limits
					// stay as they are.
					Chart.ChartArea.AxisX.AutoMax = true;
				}
				if(e.Tool.Key == "ClearAllSeriesTool")
				{
					if(LastDevTab != null)
					{
						(LastDevTab.Tag as Dev_Universal_Class).ClearAllDates();
					}
				}
				if(e.Tool.Key == "ImageFileTool")
				{
					SaveToFileGraph(Chart);
				}
			}
		}

		/// <summary>
		/// Switching all four axis limits to automatic makes the chart fit its range to the data
		/// again, undoing any zoom or pan.
		/// </summary>
		private void SuperZoomAll(C1Chart Chart) 
		{
			Chart.ChartArea.AxisX.AutoMax = true;
			Chart.ChartArea.AxisX.AutoMin = true;
			Chart.ChartArea.AxisY.AutoMax = true;
			Chart.ChartArea.AxisY.AutoMin = true;
		}

		private void SaveToFileGraph(C1.Win.C1Chart.C1Chart Chart)
		{
			SaveFileDialog.InitialDirectory="C:";
			SaveFileDialog.Filter = "Bitmap (*.bmp)|*.bmp|EMF Enhanced Metafile Format (*.emf)|*.emf|Graphics Interchange Format (*.gif)|*.gif|Joint Photographic Experts Group (*.jpg)|*.jpg|W3C Portable Network Graphics (*.png)|*.png";
			SaveFileDialog.DefaultExt = "bmp";
			SaveFileDialog.FileName = "image1";
			SaveFileDialog.OverwritePrompt = true;
			SaveFileDialog.CheckPathExists = true;
			SaveFileDialog.RestoreDirectory = false;
			SaveFileDialog.ValidateNames = true;
			if(SaveFileDialog.ShowDialog(this) == DialogResult.OK)
			{
				// The format comes from the chosen filter entry, not the typed extension, so a
				// name ending in .png saved with the Bitmap entry is still written as BMP.
				Chart.SaveImage(SaveFileDialog.FileName, getImageFormatFromDlg(SaveFileDialog.FilterIndex));
			}
		}

		/// <summary>
		/// Index is the dialog's 1-based FilterIndex in the same order as the filter in
		/// SaveToFileGraph, e.g. the fourth entry gives JPEG; any other index falls back to BMP.
		/// </summary>
		private ImageFormat getImageFormatFromDlg(int index)
		{
			switch(index)
			{
				case 1: return ImageFormat.Bmp;
				case 2: return ImageFormat.Emf;
				case 3: return ImageFormat.Gif;
				case 4: return ImageFormat.Jpeg;
				case 5: return ImageFormat.Png;
				default: return ImageFormat.Bmp;
			}
		}
		#endregion

		#region ----------> Chart Event Handler <----------
		private void SuperChart_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// Any failure, e.g. an X value outside the OLE Automation date range, is swallowed, so
			// the label keeps its previous text.
			try 
			{
				double x_val = 0, y_val = 0;
				// The pixel position is converted to data coordinates of chart group 0, and X is
				// read as an OLE Automation date, so the X axis holds timestamps in that form.
				uniChart.ChartGroups[0].CoordToDataCoord(e.X, e.Y, ref x_val, ref y_val);
				DateTime dt = DateTime.FromOADate(x_val);
				string dat = dt.ToString("dd.MM.yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo) + "  "
					+ dt.ToString("T", System.Globalization.DateTimeFormatInfo.InvariantInfo);
				// The value is rounded to five decimals, e.g. 12.3456789 shows as 12.34568.
				uniChart.ChartLabels[0].Text = "Значение: " + Math.Round(y_val, 5) + "\nВремя: " + dat;
			}
			catch{}
		}
		#endregion

		#region ----> Closing a window on program exit handler <----
		/// <summary>
		/// Sets StopEx on every device of every port before the form closes; the handler neither
		/// cancels the close nor waits.
		/// </summary>
		private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			foreach(SerialPortClass tempPort in MForm.SerialPorts)
			{
				foreach(DevBaseClass o in tempPort.Device)
				{
					o.StopEx = true;
				}				
			}
		}
		#endregion

		/// <summary>
		/// Runs only while the time tab is shown, because SetTimePage_Enter starts the timer and
		/// SetTimePage_Leave stops it.
		/// </summary>
		private void TimeTimer_Tick(object sender, EventArgs e)
		{
			Dev_Universal_Class currDev = LastDevTab.Tag as Dev_Universal_Class;
			// Slots 0–5 hold year, month, day, hour, minute and second; a parameter the device
			// lacks leaves its slot null.
			Parameter_Class[] timepar = new Parameter_Class[6];
			Parameter_Class par;

			// считываем время непосредственно с устройства
			par = currDev.GetParameterByName("year");
			if(par != null)
			{
				timepar[0] = par;
				par.ReadParam();
			}
			par = currDev.GetParameterByName("mnth");
			if(par != null)
			{
				timepar[1] = par;
				par.ReadParam();
			}
			par = currDev.GetParameterByName("day");
			if(par != null)
			{
				timepar[2] = par;
				par.ReadParam();
			}
			par = currDev.GetParameterByName("hour");
			if(par != null)
			{
				timepar[3] = par;
				par.ReadParam();
			}
			par = currDev.GetParameterByName("min");
			if(par != null)
			{
				timepar[4] = par;
				par.ReadParam();
			}
			par = currDev.GetParameterByName("sec");
			if(par != null)
			{
				timepar[5] = par;
				par.ReadParam();
			}

			// The PC time is shown first, so TimeLbl updates even when the device time cannot be
			// built.
			DateTime dt = DateTime.Now;
			TimeLbl.Text = dt.ToString("dd.MM.yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo) + "   "
				+ dt.ToString("T", System.Globalization.DateTimeFormatInfo.InvariantInfo);
			try
			{
				// A null slot or an out-of-range field such as month 13 throws here; the catch
				// then shows the invalid-time text and clears the difference.
				dt = new DateTime(timepar[0].UshortVal, timepar[1].UshortVal, timepar[2].UshortVal, timepar[3].UshortVal, timepar[4].UshortVal, timepar[5].UshortVal);
			}
			catch
			{
				TimeDevLbl.Text = "Некорректное время";
				TimeDLbl.Text = "";
				return;
			}
			TimeDevLbl.Text = dt.ToString("dd.MM.yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo) + "   "
				+ dt.ToString("T", System.Globalization.DateTimeFormatInfo.InvariantInfo);

			// determine difference time
			TimeSpan ts;
			DateTime thisday = DateTime.Now;
			// The difference is PC time minus device time, so it is negative when the device clock
			// runs ahead. Fields are not zero-padded, e.g. 1 day 2 h 3 min 4.5 s shows as "1 /
			// 2:3:4.500".
			ts = thisday.Subtract(dt);
			TimeDLbl.Text = ts.Days.ToString()
				+ " / " +ts.Hours.ToString()
				+ ":" +ts.Minutes.ToString()
				+ ":" +ts.Seconds.ToString()
				+ "." +ts.Milliseconds.ToString();
		}

		/// <summary>
		/// Reads the date and time from the real-time clock through port 112 (register index) and
		/// port 113 (data), sets Windows local time from it, then starts TimeTimer. If WinIo fails
		/// to initialise, the sync button is disabled, a message about running as administrator is
		/// shown, and only the timer starts.
		/// </summary>
		private unsafe void SetTimePage_Enter(object sender, EventArgs e)
		{
			UInt32 Port112 = 0;
			bool ok = false;
			Byte[] DVAL = new Byte[10];
			string TempStr = "";
			int i, m;
			Time.SYSTEMTIME sysTim;
			DateTime[] dt = new DateTime[2];
			if(LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class currDev = LastDevTab.Tag as Dev_Universal_Class;

			try 
			{
				// A pointer size of 8 means a 64-bit process, which selects the 64-bit WinIo
				// functions; otherwise the 32-bit ones are used.
				bool is64bit = IntPtr.Size == 8;
				bool res;
				if(is64bit)
				{
					res = InitializeWinIo64();
				}
				else
				{
					res = InitializeWinIo32();
				}
				TimeSyncBtn.Enabled = res;
				if(res)
				{
					ok = false;
					// There are at most two read attempts: the second runs only if the first left
					// ok false, and dt[m] holds the value built on that attempt.
					for(m = 0; m < 2; m++)
					{
						if(!ok)
						{
							for(i = 0; i < DVAL.Length; i++)
							{
								// Indexes 1, 3 and 5 are skipped; only 0, 2, 4, 6, 7, 8 and 9 are
								// used for the date and weekday below.
								if(i==1 || i==3 ||i==5)
									continue;
								// Writing the index to port 112 selects the clock register, then
								// one byte is read back from port 113.
								if(is64bit)
									ok = SetPortVal64(112, (UInt32)i, 1);
								else
									ok = SetPortVal32(112, (UInt32)i, 1);
								if(ok)
								{
									if(is64bit)
										ok = GetPortVal64(113, ref Port112, 1);
									else
										ok = GetPortVal32(113, ref Port112, 1);
								}
								if(!ok)
									break;

								// HexToStr takes the first byte of Port112 in memory (its low byte
								// on little-endian) as two hex digits, which are then parsed as a
								// decimal number. Packed BCD therefore comes out directly: 0x45
								// gives "45" and then 45. A byte such as 0x2A gives "2A", which
								// fails to parse and ends the attempt.
								currDev.ParentPort.HexToStr((byte*)&Port112, ref TempStr, 1);
								try
								{
									DVAL[i] = Convert.ToByte(TempStr);
								}
								catch
								{
									ok = false;
									break;
								}
							}
							try
							{
								// Index 9 is the two-digit year (n becomes 2000 + n), 8 the month,
								// 7 the day, 4 the hour, 2 the minute and 0 the second. An
								// impossible combination marks the attempt as failed.
								dt[m] = new DateTime(DVAL[9] + 2000, DVAL[8], DVAL[7], DVAL[4], DVAL[2], DVAL[0]);
							}
							catch
							{
								ok = false;
							}
						}
					}
				}
				else
				{
					MessageBox.Show("Функция синхронизации времени доступна только при запуске программы от имени администратора.", "Внимание!", MessageBoxButtons.OK);
				}

				// The PC clock is set only after a successful read; index 6 supplies the day of
				// week and milliseconds are zeroed.
				if(ok)
				{
					sysTim.wYear = (UInt16)(2000 + DVAL[9]);
					sysTim.wMonth = DVAL[8];
					sysTim.wDayOfWeek = DVAL[6];
					sysTim.wDay = DVAL[7];
					sysTim.wHour = DVAL[4];
					sysTim.wMinute = DVAL[2];
					sysTim.wSecond = DVAL[0];
					sysTim.wMilliseconds = 0;
					Time.SetLocalTime(ref sysTim);
				}
				// The timer starts whether or not the clock was read, so the device time is still
				// polled.
				TimeTimer.Enabled = true;
			}
			catch
			{
				// Any exception from the port functions disables the sync button and asks the user
				// to select the tab again.
				MessageBox.Show("Ошибка получения системного времени. " +
					"Попробуйте повторить выбор вкладки 'Синхронизация времени'. ", "Внимание!", MessageBoxButtons.OK);
				TimeSyncBtn.Enabled = false;
			}
		}
		
		private void SetTimePage_Leave(object sender, EventArgs e)
		{
			TimeTimer.Enabled = false;
		}

		private void TimeSyncBtn_Click(object sender, EventArgs e)
		{
			if(LastDevTab == null)
			{
				AddLogMsg(Constants.ErrorCaption);					
			}
			else
			{
				try
				{
					Parameter_Class[] timepar = new Parameter_Class[6];
					// The time is captured once, so all six fields come from the same instant.
					DateTime CurrTime = DateTime.Now;
					Dev_Universal_Class currDev = LastDevTab.Tag as Dev_Universal_Class;
					Parameter_Class par;

					par = currDev.GetParameterByName("year");
					// Any of the six parameters missing from the device configuration aborts the
					// sync before anything is written, and the log names the missing one.
					if(par == null)
					{
						AddLogMsg("Отсутствует параметр year в конфигурационных файлах устройства.");
						goto error;
					}
					timepar[0] = par;
					par.UshortVal = (UInt16)CurrTime.Year;
					par = currDev.GetParameterByName("mnth");
					if(par == null)
					{
						AddLogMsg("Отсутствует параметр mnth в конфигурационных файлах устройства.");
						goto error;
					}
					timepar[1] = par;
					par.UshortVal = (UInt16)CurrTime.Month;
					par = currDev.GetParameterByName("day");
					if(par == null)
					{
						AddLogMsg("Отсутствует параметр day в конфигурационных файлах устройства.");
						goto error;
					}
					timepar[2] = par;
					par.UshortVal = (UInt16)CurrTime.Day;
					par = currDev.GetParameterByName("hour");
					if(par == null)
					{
						AddLogMsg("Отсутствует параметр hour в конфигурационных файлах устройства.");
						goto error;
					}
					timepar[3] = par;
					par.UshortVal = (UInt16)CurrTime.Hour;
					par = currDev.GetParameterByName("min");
					if(par == null)
					{
						AddLogMsg("Отсутствует параметр min в конфигурационных файлах устройства.");
						goto error;
					}
					timepar[4] = par;
					par.UshortVal = (UInt16)CurrTime.Minute;
					par = currDev.GetParameterByName("sec");
					if(par == null)
					{
						AddLogMsg("Отсутствует параметр sec в конфигурационных файлах устройства.");
						goto error;
					}
					timepar[5] = par;
					par.UshortVal = (UInt16)CurrTime.Second;

					string ResStr = "";
					// Only parameters not marked Grupped are written here, one at a time.
					// WriteUshort returns an empty string on success, and the first error skips
					// the remaining writes.
					foreach(Parameter_Class tPar in timepar)
					{
						if(!tPar.Grupped)
						{
							ResStr = tPar.WriteUshort(tPar.UshortVal);
							if(ResStr != "")
							{
								AddLogMsg("Ошибка записи параметров: " + ResStr);
								goto error;
							}
						}
					}
					MessageBox.Show("Время успешно синхронизировано.", "Сообщение", MessageBoxButtons.OK);
					return;
				}
				catch(Exception ex)
				{
					AddLogMsg("Sync time error:  " + ex.Message);
					goto error;
				}
			}
			// Every failure path ends here with one message that points the user to the message
			// log.
			error:
			MessageBox.Show("Ошибка синхронизации времени. Смотри журнал сообщений.", "Ошибка", MessageBoxButtons.OK);
		}

		private void GridsTabs_SelectedTabChanged(object sender, Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs e)
		{
			// Only tabs with a matching ParamGrid entry are handled; tab index i selects
			// ParamGrid[i].
			if(e.Tab.Index < (CurrentDevice as Dev_Universal_Class).ParamGrid.Count)
			{
				int selTab = GridsTabs.SelectedTab.Index;
				Grid_Class currGrid = (CurrentDevice as Dev_Universal_Class).ParamGrid[selTab] as Grid_Class;
				// The panel's Tag is set to the grid before ReFreshGrid redraws it with that
				// grid's column widths.
				TreeXXPnl.Tag = currGrid.Grid;
				ReFreshGrid(TreeXXPnl, currGrid.ColWidth, currGrid.Grid);
			}
		}
	}
}
