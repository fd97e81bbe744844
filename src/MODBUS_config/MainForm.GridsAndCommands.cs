/*
 * Turns a device's parameter arrays into the form's grids and runs the per-device commands behind
 * the tab buttons. ReFreshChannalsTab rebuilds the tab strip, every parameter grid and the graph
 * settings grid from a Dev_Universal_Class, with ReFreshGrid mapping each Parameter_Class type to
 * a cell style, checkbox, combo list or button. The write workers run as ThreadStart delegates
 * through ExchangeThread, share StopRW and Progress, and close the port in their finally blocks.
 * Calibration commands run synchronously on the UI thread; periodic exchange is started and
 * stopped here, and its end comes back through AfterThread.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO.Ports;
using Microsoft.Win32;
using System.Threading;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using C1.C1Excel;
using C1.Win.C1FlexGrid;
using C1.Win.C1Chart;
using C1.Win.C1Input;

namespace MODBUS_config
{
	public partial class MainForm : System.Windows.Forms.Form
	{
		public void ReFreshChannalsTab(Dev_Universal_Class uDev)
		{
			// Tab keys run grid1, grid2 and so on, with captions from each Grid_Class, so tab
			// index i shows ParamGrid[i]; the first tab is then selected.
			GridsTabs.Tabs.Clear();
			int i = 0;
			foreach (Grid_Class ParamGrid in uDev.ParamGrid)
			{
				i++;
				GridsTabs.Tabs.Add("grid" + i.ToString(), ParamGrid.Name);
			}
			if (GridsTabs.Tabs.Count > 0)
				GridsTabs.SelectedTab = GridsTabs.Tabs[0];

			// When the device has no InitGrid, IdentGrid keeps its previous content and
			// visibility.
			if (uDev.InitGrid.Grid != null)
			{
				ReFreshGrid(IdentGrid, uDev.InitGrid.ColWidth, uDev.InitGrid.Grid);
				IdentGrid.Tag = uDev.InitGrid.Grid;
				IdentGrid.Visible = true;
			}
			// Callers that want to keep a status message must set it again after this call.
			CalTextEdit.Text = "";

			// ExPeriod is in milliseconds and the editor shows seconds to three decimals: 1500
			// becomes 1.5.
			OprPeriodDev.Value = Math.Round((float)uDev.ExPeriod/1000,3);

			// Guarded because the strip is empty when the device has no parameter grids.
			if (GridsTabs.SelectedTab != null && GridsTabs.SelectedTab.Index < uDev.ParamGrid.Count && GridsTabs.SelectedTab.Index >= 0)
			{
				int Index = GridsTabs.SelectedTab.Index;
				Grid_Class TreePanel = uDev.ParamGrid[Index] as Grid_Class;
				ReFreshGrid(TreeXXPnl, TreePanel.ColWidth, TreePanel.Grid);
				TreeXXPnl.Tag = TreePanel.Grid;
			}

			ReFreshGrid(OTKgrid, uDev.OTKGrid.ColWidth, uDev.OTKGrid.Grid);
			OTKgrid.Tag = uDev.OTKGrid.Grid;

			ReFreshGrid(AdjusteRgrid, uDev.AdjusterGrid.ColWidth, uDev.AdjusterGrid.Grid);
			AdjusteRgrid.Tag = uDev.AdjusterGrid.Grid;

			// Setup the chart.Grid...
			GraphGrid.Clear();
			GraphGrid.ShowButtons = ShowButtonsEnum.Always;
			// Four rows: names, poll flag, display flag and colour index.
			GraphGrid.Rows.Count = 4;

			ArrayList ExPars = new ArrayList();
			foreach (Parameter_Class parametr in uDev.ParametersList)
			{
				if (parametr.GraphExchangeable)
					ExPars.Add(parametr);
			}
			// One column per GraphExchangeable parameter plus the label column: 3 such parameters
			// give 4 columns.
			GraphGrid.Cols.Count = ExPars.Count + 1;
			
			// Without graphable parameters the grid is hidden and nothing else is set up.
			if (ExPars.Count == 0)
			{
				GraphGrid.Visible = false;
				return;
			}
			GraphGrid.Visible = true;

			GraphGrid[1,0] = "Опрос";
			GraphGrid[2,0] = "Отображение";
			GraphGrid[3,0] = "Цвет";

			for (int j = 0; j < ExPars.Count; j++)
			{
				Parameter_Class parametr = ExPars[j] as Parameter_Class;
				// Lets GraphGrid_AfterEdit find the parameter behind an edited column.
				GraphGrid.Cols[j+1].UserData = parametr;
				GraphGrid[0,j+1] = parametr.ShortName;

				GraphGrid.SetCellStyle(1,j+1,TreeXXPnl.Styles["bool"]);
				if (parametr.ExEnabled)
				{
					GraphGrid.SetCellCheck(1,j+1,CheckEnum.Checked);
				}
				else
				{
					GraphGrid.SetCellCheck(1,j+1,CheckEnum.Unchecked);
				}
				GraphGrid.SetCellStyle(2,j+1,TreeXXPnl.Styles["bool"]);
				if (parametr.GrEnabled)
				{
					GraphGrid.SetCellCheck(2,j+1,CheckEnum.Checked);
				}
				else
				{
					GraphGrid.SetCellCheck(2,j+1,CheckEnum.Unchecked);
				}

				GraphGrid.SetCellStyle(3,j+1,"ColorListStyle");
				// Stored as an int index, which GraphGrid_AfterEdit reads back and clamps.
				GraphGrid.SetData(3,j+1,(int)parametr.color);
			}
		}

		private void ReFreshGridBtn_Click(object sender, System.EventArgs e)
		{
			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class uDev = LastDevTab.Tag as Dev_Universal_Class;
			if (!uDev.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			// The grids are rebuilt only when ExchangeThread reports true.
			AddLogMsg(Constants.MsgReadParam);
			if (ExchangeThread(new ThreadStart(ReadChannalsTab)))
				ReFreshChannalsTab(uDev);
		}

		/// <summary>
		/// Rebuilds a grid from a parameter array of the same shape, choosing style and content by
		/// parameter type. The styles are taken from TreeXXPnl, so they must exist there even when
		/// another grid is being filled.
		/// </summary>
		public void ReFreshGrid(C1.Win.C1FlexGrid.C1FlexGrid grid, int[] ColWidth, Parameter_Class[,] ParamGrid)
		{
			Parameter_Class PrevParam = null;
			string BoldCentreText = "";

			grid.Clear();
			grid.ShowButtons = ShowButtonsEnum.Always;
			grid.Rows.Count = ParamGrid.GetLength(0);
			grid.Cols.Count = ParamGrid.GetLength(1);

			// ColWidth may be shorter than the column count; the remaining columns keep their
			// default width.
			for(int j = 0; j < ColWidth.Length; j++)
				grid.Cols[j].Width = ColWidth[j];

			for (int i = 0; i < grid.Rows.Count; i++)
				for (int j = 0; j < grid.Cols.Count; j++)
			{
				Parameter_Class parametr = ParamGrid[i,j];

				if (PrevParam != null)
				{
					// PrevParam is the previous cell in row-major order, so a row's first cell is
					// compared with the last cell of the row above. A match (the same object, or a
					// None header with the same FullName) turns merging on for row i.
					if (PrevParam == parametr || PrevParam.FullName == parametr.FullName && parametr.Type == Parameter_Class.ParType.None)
						grid.Rows[i].AllowMerging = true;
				}
				PrevParam = parametr;

				// HEX-edited parameters show their text and get no type-specific style.
				if (parametr.HEXedited)
				{
					grid[i,j] = parametr.StringVal;
					continue;
				}
				switch (parametr.Type)
				{
					case Parameter_Class.ParType.GoGoBtn:
						// Button rows are taller, and each button cell gets its own style so it
						// can carry that parameter's GoGoBtn editor.
						grid.Rows[i].Height = 27;
						CellStyle GoSelfCalibADCStyle = grid.Styles.Add("GoSelfCalibADCBtn" + i.ToString() + j.ToString());
						GoSelfCalibADCStyle.Editor = parametr.GoGoBtn;
						GoSelfCalibADCStyle.TextAlign = TextAlignEnum.CenterCenter;
						GoSelfCalibADCStyle.BackColor = Color.Silver;
						grid.SetCellStyle(i,j,GoSelfCalibADCStyle);
						grid[i,j] = parametr.Name;
						break;

					case Parameter_Class.ParType.None:
						// Headers are bold except in column 0.
						if (j > 0) BoldCentreText = "BoldCenterText";
						else BoldCentreText = "CenterCenter";
						grid.SetCellStyle(i,j,TreeXXPnl.Styles[BoldCentreText]);
						grid[i,j] = parametr.FullName;
						break;

					case Parameter_Class.ParType.Float:
						grid.SetCellStyle(i,j,TreeXXPnl.Styles["CenterCenterFloat"]);
						grid[i,j] = parametr.FloatVal;
						break;

					case Parameter_Class.ParType.Ushort:
						grid.SetCellStyle(i,j,TreeXXPnl.Styles["CenterCenterUshort"]);
						grid[i,j] = parametr.UshortVal;
						break;

					case Parameter_Class.ParType.Sshort:
						grid.SetCellStyle(i,j,TreeXXPnl.Styles["CenterCenterSshort"]);
						grid[i,j] = parametr.SshortVal;
						break;

					case Parameter_Class.ParType.List:
						// Editable lists get a per-cell combo built from strListLine; read-only
						// lists show only the current item's text.
						if (parametr.ReadOnly)
							grid.SetCellStyle(i,j,TreeXXPnl.Styles["CenterCenter"]);
						else
						{
							CellStyle ListStyle = grid.Styles.Add("ListStyle" + i.ToString() + j.ToString());
							ListStyle.ComboList = parametr.strListLine;
							grid.SetCellStyle(i,j,ListStyle);
						}
						grid[i,j] = parametr.GetCurrListString();
						break;

					// All sixteen bit types, ExchangeSwitch and Bool are shown as checkboxes bound
					// to BoolVal.
					case Parameter_Class.ParType.bit1:
					case Parameter_Class.ParType.bit2:
					case Parameter_Class.ParType.bit3:
					case Parameter_Class.ParType.bit4:
					case Parameter_Class.ParType.bit5:
					case Parameter_Class.ParType.bit6:
					case Parameter_Class.ParType.bit7:
					case Parameter_Class.ParType.bit8:
					case Parameter_Class.ParType.bit9:
					case Parameter_Class.ParType.bit10:
					case Parameter_Class.ParType.bit11:
					case Parameter_Class.ParType.bit12:
					case Parameter_Class.ParType.bit13:
					case Parameter_Class.ParType.bit14:
					case Parameter_Class.ParType.bit15:
					case Parameter_Class.ParType.bit16:
						grid.SetCellStyle(i,j,TreeXXPnl.Styles["bool"]);
						if (!parametr.BoolVal)
							grid.SetCellCheck(i,j,CheckEnum.Unchecked);
						else
							grid.SetCellCheck(i,j,CheckEnum.Checked);
						break;

					case Parameter_Class.ParType.ExchangeSwitch:
						grid.SetCellStyle(i,j,TreeXXPnl.Styles["bool"]);
						if (parametr.BoolVal)
							grid.SetCellCheck(i,j,CheckEnum.Checked);
						else
							grid.SetCellCheck(i,j,CheckEnum.Unchecked);
						break;

						case Parameter_Class.ParType.Bool:
						grid.SetCellStyle(i,j,TreeXXPnl.Styles["bool"]);
						if (!parametr.BoolVal)
							grid.SetCellCheck(i,j,CheckEnum.Unchecked);
						else
							grid.SetCellCheck(i,j,CheckEnum.Checked);
						break;

					// String cells get no special style; a type with no case here stays empty
					// after the Clear above.
					case Parameter_Class.ParType.String:
						grid[i,j] = parametr.StringVal;
						break;
				}

			}
		}

		private void Param40XXtab_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (Param40XXtab.SelectedIndex == 2)	// Если открывается 3-я вкладка (График)
				uToolbars.Toolbars["GraphikTools"].Visible = true;
			else
				uToolbars.Toolbars["GraphikTools"].Visible = false;
		}

		private void TEXTWrBtn_Click(object sender, System.EventArgs e)
		{
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			
			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}

			Dev_Universal_Class Dev = LastDevTab.Tag as Dev_Universal_Class;
			// Trimmed, then cut to 16 characters: a 20-character entry sends its first 16.
			string TExT = TEXTEdit.Text.Trim();
			if (TExT.Length > 16)
				TExT = TExT.Substring(0,16);
			string res = Dev.TEXTWrite(TExT);

			// An empty result from TEXTWrite means success.
			if (res == "")
				res = "Запись успешно завершена.";
			
			MessageBox.Show(res, Constants.WarningCaption, MessageBoxButtons.OK);
			AddLogMsg(res);
		}

		private void TEXTEdit_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Blocks every character above code 126, so only ASCII is entered; Backspace and other
			// control characters still pass.
			if ((int)e.KeyChar > 126)
				e.Handled = true;
		}

		private void RESETdev_Click(object sender, System.EventArgs e)
		{
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			if (MessageBox.Show(Constants.MsgReset, Constants.WarningCaption, MessageBoxButtons.YesNo) == DialogResult.No)
				return;

			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			// GoRESET runs synchronously, and its answer is shown and logged whatever it says.
			string answer = (LastDevTab.Tag as Dev_Universal_Class).GoRESET();
			MessageBox.Show(answer, Constants.WarningCaption, MessageBoxButtons.OK);
			AddLogMsg(answer);
		}

		private void BLINKdev_Click(object sender, System.EventArgs e)
		{
			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class Device = LastDevTab.Tag as Dev_Universal_Class;
			// This guard checks the tab's device rather than CurrentDevice.
			if (!Device.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}

			MessageBox.Show(Device.GoBLINK(), Constants.WarningCaption, MessageBoxButtons.OK);
		}

		private void HEX_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Same hexadecimal-only filter as TreeXXPnl_KeyPress.
			if (!((e.KeyChar >= '0' && e.KeyChar <= '9') || (e.KeyChar >= 'A' && e.KeyChar <= 'F') || (e.KeyChar >= 'a' && e.KeyChar <= 'f')))
				e.Handled = true;
		}

		private void RdIdentifybtn_Click(object sender, System.EventArgs e)
		{
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}

			AddLogMsg(Constants.MsgReadExParam);
			// The identify tab is refreshed only when ExchangeThread reports true.
			if (ExchangeThread(new ThreadStart(ReadExchangeTab)))
				ReFreshIdentifyTab();
		}

		private void WrExBtn_Click(object sender, System.EventArgs e)
		{
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			if (MessageBox.Show(Constants.MsgWriteQ, Constants.WarningCaption, MessageBoxButtons.YesNo) != DialogResult.Yes)
				return;

			AddLogMsg(Constants.MsgWriteExParam);
			// Copied on the UI thread because WriteExchangeTab runs as a parameterless ThreadStart
			// and reads these fields. BC, PDC and Pt are combo indices, not baud or parity values.
			Ad = (byte)Addressedit.Value;
			BC = (byte)BoudCombo.SelectedIndex;
			PDC = (byte)ParityDevCombo.SelectedIndex;
			Pt = (byte)Protocoltype.SelectedIndex;
			ExchangeThread(new ThreadStart(WriteExchangeTab));
		}

		/// <summary>
		/// Writes address, baud rate, parity and protocol in that order, with progress at 30, 57,
		/// 80 and 90. Once the port opens, address and baud rate are always attempted; the last two
		/// are skipped once StopRW is set.
		/// </summary>
		private void WriteExchangeTab()
		{
			Dev_Universal_Class Device = null;
			int Err = 0;
			string retval = "";
			try
			{
				if (LastDevTab == null)
				{
					AddLogMsg(Constants.ErrWriteDef);
					return;
				}
				Device = LastDevTab.Tag as Dev_Universal_Class;
				// A port that fails to open counts one error and returns; the finally block still
				// reports it.
				if (!Device.ParentPort.OpenPort())
				{
					ExchangeProgress(0, 247, "");
					Err ++;
					return;
				}
				
				StopRW = false;

				Progress.SetProgressValue(30);
				retval = Device.AddressWrite(Ad);
				if (retval != "")
				{
					AddLogMsg(retval);
					Err ++;
				}

				Progress.SetProgressValue(57);
				retval = Device.BAUDRATEWrite(BC);
				if (retval != "")
				{
					AddLogMsg(retval);
					Err ++;
				}

				if (!StopRW)
				{
					Progress.SetProgressValue(80);
					retval = Device.PARITYWrite(PDC);
					if (retval != "")
					{
						AddLogMsg(retval);
						Err ++;
					}
					
					if (!StopRW)
					{
						Progress.SetProgressValue(90);
						retval = Device.PROTOCOLWrite(Pt);
						if (retval != "")
						{
							AddLogMsg(retval);
							Err ++;
						}
					}
				}
			}
			catch (Exception ex)
			{
				AddLogMsg("Write thread error:  " + ex.Message);
				Err ++;
			}
			finally
			{
				// Runs on every exit: it closes the port if a device was found, clears StopRW, and
				// shows the error text or hides the progress window.
				Progress.SetProgressValue(100);
				if (Device != null)
					Device.ParentPort.Close();
				StopRW = false;

				if (Err > 0)
					Progress.SetErrorMsg(Constants.ErrWriteParam);
				else
					Progress.FormHide();
			}
		}

		private void WrParamBtn_Click(object sender, System.EventArgs e)
		{
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}

			if (MessageBox.Show(Constants.WriteAllStartText, Constants.WarningCaption, MessageBoxButtons.YesNo) != DialogResult.Yes)
				return;
				
			AddLogMsg(Constants.MsgWriteParam);
			ExchangeThread(new ThreadStart(WriteChannalsTab));
		}

		// Многопоточные функции (экземпляры ThreadStart) не должны иметь параметров (http://msdn.microsoft.com/library/en-us/cpref/html/frlrfSystemThreadingThreadStartClassTopic.asp)
		public void WriteChannalsTab()
		{

			// Calls InvalidateParam for each non-grouped parameter and concatenates the returned
			// error texts, which are logged as one entry and counted as a single error.
			Dev_Universal_Class Device = null;
			int Err = 0;
			string retval = "";
			try
			{
				if (LastDevTab == null)
				{
					AddLogMsg(Constants.ErrReadDef);
					return;
				}
				Device = LastDevTab.Tag as Dev_Universal_Class;
				if (!Device.ParentPort.OpenPort())
				{
					ExchangeProgress(0, 247, "");
					Err ++;
					return;
				}
				
				StopRW = false;
				int k = 0;
				// The step covers grouped parameters too: 40 parameters give 2.5, so k = 3 shows
				// 7.
				double add = 100d / Device.ParametersList.Count;

				foreach (Parameter_Class parametr in Device.ParametersList)
				{
					k++;
					if (!parametr.Grupped)
					{
						Progress.SetProgressValue((int)Math.Floor(add * k));
						retval += parametr.InvalidateParam();
					}
				}
				if (retval != "")
				{
					AddLogMsg(retval);
					Err ++;
				}
			}
			catch (Exception ex)
			{
				AddLogMsg("Read thread error:  " + ex.Message);
				Err ++;
			}
			finally
			{
				Progress.SetProgressValue(100);
				if (Device != null)
					Device.ParentPort.Close();
				StopRW = false;

				// Success also goes through SetErrorMsg, so the progress window stays up showing
				// the OK text instead of hiding.
				if (Err > 0)
					Progress.SetErrorMsg(Constants.ErrWriteParam);
				else
					Progress.SetErrorMsg(Constants.OkWrite);
			}
		}

		private void DEFAULT_SETbtn_Click(object sender, System.EventArgs e)
		{
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}

			if (MessageBox.Show(Constants.MsgDef, Constants.WarningCaption, MessageBoxButtons.YesNo) == DialogResult.No)
				return;

			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class DevClass = LastDevTab.Tag as Dev_Universal_Class;
			
			// Refresh paints the status before GoDEFAULT_SET blocks the UI thread.
			CalTextEdit.Text = "Идёт процесс восстановления параметров...";
			CalTextEdit.Refresh();

			string answer = DevClass.GoDEFAULT_SET();
			CalTextEdit.Text = answer;
			// Re-reads the channels so the grids show the values after the default set.
			if (ExchangeThread(new ThreadStart(ReadChannalsTab)))
				ReFreshChannalsTab(DevClass);
			// Set again because ReFreshChannalsTab clears CalTextEdit.
			CalTextEdit.Text = answer;

			MessageBox.Show(answer, Constants.WarningCaption, MessageBoxButtons.OK);
			AddLogMsg(answer);
		}

		private void VERIFY_CLBbtn_Click(object sender, System.EventArgs e)
		{
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}

			if (MessageBox.Show(Constants.MsgVerify, Constants.WarningCaption, MessageBoxButtons.YesNo) == DialogResult.No)
				return;

			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class DevClass = LastDevTab.Tag as Dev_Universal_Class;
			
			CalTextEdit.Text = "Идёт процесс проверки коэффициентов...";
			CalTextEdit.Refresh();

			// No re-read follows, unlike the default-set and restore commands.
			string answer = DevClass.GoVERIFY_CLB();
			CalTextEdit.Text = answer;

			MessageBox.Show(answer, Constants.WarningCaption, MessageBoxButtons.OK);
			AddLogMsg(answer);
		}

		private void RESTORE_CLBbtn_Click(object sender, System.EventArgs e)
		{
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}

			if (MessageBox.Show(Constants.MsgRestore, Constants.WarningCaption, MessageBoxButtons.YesNo) == DialogResult.No)
				return;

			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class DevClass = LastDevTab.Tag as Dev_Universal_Class;
			
			CalTextEdit.Text = "Идёт процесс восстановления коэффициентов...";
			CalTextEdit.Refresh();

			string answer = DevClass.GoRESTORE_CLB();
			CalTextEdit.Text = answer;
			if (ExchangeThread(new ThreadStart(ReadChannalsTab)))
				ReFreshChannalsTab(DevClass);
			// Set again because ReFreshChannalsTab clears CalTextEdit.
			CalTextEdit.Text = answer;

			MessageBox.Show(answer, Constants.WarningCaption, MessageBoxButtons.OK);
			AddLogMsg(answer);
		}

		/// <summary>
		/// Callback-функция, вызываемая в конце exchange потока для сброса состояния кнопки
		/// </summary>
		private void AfterThread(Dev_Universal_Class Dev)
		{
			// EndDev is stored before EndThread because timer500_Tick tests EndThread first and
			// then uses EndDev.
			EndDev = Dev;
			EndThread = true;
		}

		private void ExchangeDevBtn_Click(object sender, System.EventArgs e)
		{
			Dev_Universal_Class Dev = null;

			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrorCaption);
				return;
			}
			Dev = LastDevTab.Tag as Dev_Universal_Class;

			// The caption doubles as the state: Обмен starts an exchange, and any other caption
			// stops it.
			if (ExchangeBtn.Text == "Обмен")
			{
				try
				{
					// StopEx false makes the StopEx-guarded commands refuse to run while exchange
					// is active.
					Dev.StopEx = false;
					OprPeriodDev.Enabled = false;

					// The period is clamped to 0..100 s and converted to milliseconds: 2.5 s gives
					// an ExPeriod of 2500.
					if ((double)OprPeriodDev.Value > 100)
						OprPeriodDev.Value = 100d;
					if ((double)OprPeriodDev.Value < 0)
						OprPeriodDev.Value = 0;
					Dev.ExPeriod = (int)((double)OprPeriodDev.Value * 1000);
					// AfterThread is the completion callback; timer500_Tick, not this handler,
					// returns the controls to idle.
					Dev.StartExchange(new Dev_Universal_Class.AfterThread(AfterThread));

					TimerGrid.Enabled = true;
					Tree.Enabled = false;
					ExchangeBtn.Text = "Стоп";
					ExchangeBtn.Appearance = ExchangeBtn.Appearances["StopAppearance"];
				}
				catch (Exception ex)
				{
					// On failure only the caption is reset.
					ExchangeBtn.Text = "Обмен";
					AddLogMsg("Start exchange error:  " + ex.Message);
				}
			}
			else
			{
				try
				{
					// Stopping sets StopEx and waits up to 5 seconds for the thread; the reference
					// is dropped even if the thread is still alive after the wait.
					if (Dev.ExchangeThread != null && Dev.ExchangeThread.IsAlive)
					{
						Dev.StopEx = true;
						Dev.ExchangeThread.Join(5000);
						Dev.ExchangeThread = null;
					}
				}
				catch (Exception ex)
				{
					AddLogMsg("Stop exchange rror:  " + ex.Message);
				}
			}
		}
	}
}
