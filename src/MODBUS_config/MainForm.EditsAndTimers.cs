/*
 * Handles edits in the parameter grids and the graph settings grid, the service commands of the
 * device tabs, and two timer ticks that move the results of background work onto the controls.
 * Grid handlers find the parameter behind a cell through the grid's Tag, a Parameter_Class[,] of
 * the grid's shape. TreeXXPnl_BeforeEdit saves the cell value so that TreeXXPnl_AfterEdit can put
 * it back when a write fails. Device commands refuse to run while periodic exchange is active
 * (StopEx false). timer500_Tick drains the message lists under their SyncRoot locks and resets the
 * exchange controls once EndThread is set.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinToolbars;
using System.Threading;
using C1.Win.C1Chart;
using C1.Win.C1FlexGrid;
using C1.C1Excel;
using System.IO.Compression;

namespace MODBUS_config
{
	public partial class MainForm : System.Windows.Forms.Form
	{
//////////////СПИСКИ***СПИСКИ***СПИСКИ///////////////////////////////////////
		private void TreeXXPnl_AfterEdit(object sender, RowColEventArgs e)
		{
			// Works for any grid whose Tag holds the array built for ReFreshGrid, so cell e.Row,
			// e.Col maps straight to the parameter being written.
			string ErrMsg = "";
			C1FlexGrid CFGrid = sender as C1FlexGrid;
			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class dev = LastDevTab.Tag as Dev_Universal_Class;
			Parameter_Class	par = (CFGrid.Tag as Parameter_Class[,])[e.Row, e.Col];
			// Cells of GoGoBtn parameters, which ReFreshGrid gives a button editor, are not
			// written from here.
			if (par.Type != Parameter_Class.ParType.GoGoBtn)
			{
				try
				{
					// WriteParam returns an empty string on success and an error text otherwise;
					// on error the cell gets back the value saved in TreeXXPnl_BeforeEdit.
					ErrMsg = par.WriteParam(CFGrid.GetData(e.Row, e.Col));
					if (ErrMsg != "")
					{
						CFGrid[e.Row, e.Col] = GridEditedValue;
						MessageBox.Show(ErrMsg, Constants.ErrorCaption, System.Windows.Forms.MessageBoxButtons.OK);
						AddLogMsg(ErrMsg);
					}
					// Runs even after a failed write. AfterRefresh re-reads the whole channels tab
					// and rebuilds every grid, which also moves the channel tab strip back to its
					// first tab.
					if (par.AfterRefresh)
						if (par.Type != Parameter_Class.ParType.GoGoBtn)
							if (ExchangeThread(new ThreadStart(ReadChannalsTab)))
								ReFreshChannalsTab(dev);
					// RefreshOne re-reads only the dependent parameters in RefreshablePar, here on
					// the UI thread, then rebuilds the grids from the values held in memory.
					if (par.RefreshOne)
					{
						foreach (Parameter_Class rpar in par.RefreshablePar)
						{
							rpar.ReadParam();
						}
						ReFreshChannalsTab(dev);
					}
				}
				catch (Exception ex)
				{
					// An exception from the write or the refresh also restores the pre-edit value.
					if (par.Type != Parameter_Class.ParType.GoGoBtn)
						CFGrid[e.Row, e.Col] = GridEditedValue;
					MessageBox.Show(ex.Message, Constants.ErrorCaption, System.Windows.Forms.MessageBoxButtons.OK);
					AddLogMsg("GridAfterEdit error:  " + ex.Message);
				}
			}
		}
		//проверка изменений
		private void TreeXXPnl_BeforeEdit(object sender, RowColEventArgs e)
		{
			C1FlexGrid CFGrid = sender as C1FlexGrid;
			try
			{
				if (LastDevTab == null)
				{
					AddLogMsg(Constants.ErrReadDef);
					return;
				}
				Parameter_Class par = (CFGrid.Tag as Parameter_Class[,])[e.Row, e.Col];
				// Saved for TreeXXPnl_AfterEdit, which restores it if the write fails.
				GridEditedValue = CFGrid.GetData(e.Row, e.Col);
				if (par.ReadOnly)
					e.Cancel = true;
			}
			catch
			{
				// If the cell cannot be mapped to a parameter (null Tag, index outside the array),
				// the edit goes ahead and GridEditedValue keeps whatever the previous edit stored.
				return;
			}
		}

		private void TreeXXPnl_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Only hexadecimal digits pass; every other character, control characters included, is
			// swallowed.
			if ((e.KeyChar >= '0' && e.KeyChar <= '9') || (e.KeyChar >= 'A' && e.KeyChar <= 'F') || (e.KeyChar >= 'a' && e.KeyChar <= 'f'))
			{
			}
			else e.Handled = true;
		}

		//графики***графики***графики
		private void GraphGrid_AfterEdit(object sender, C1.Win.C1FlexGrid.RowColEventArgs e)
		{
			// ReFreshChannalsTab places the parameter in the column's UserData. Rows 1 to 3 hold
			// the poll flag, the display flag and the colour; row 0 holds the names.
			Parameter_Class par = (GraphGrid.Cols[e.Col].UserData as Parameter_Class);
			switch (e.Row)
			{
				case 1:
					if (GraphGrid.GetCellCheck(e.Row, e.Col) == CheckEnum.Checked)
						par.ExEnabled = true;
					else par.ExEnabled = false;
					break;
				case 2:
					if (GraphGrid.GetCellCheck(e.Row, e.Col) == CheckEnum.Checked)
						par.GrEnabled = true;
					else par.GrEnabled = false;
					// The chart series follows the display flag at once.
					par.Serie.Display = (par.GrEnabled) ? SeriesDisplayEnum.Show : SeriesDisplayEnum.Exclude;
					break;
				case 3:
					// The colour index is clamped into ColorList: with 8 entries, 9 becomes 7 and
					// -1 becomes 0.
					int ColorIndexNew = (int)GraphGrid.GetData(e.Row, e.Col);
					if (ColorIndexNew < 0) ColorIndexNew = 0;
					if (ColorIndexNew >= Constants.ColorList.Length)
						ColorIndexNew = Constants.ColorList.Length - 1;
					par.Set_color((byte)ColorIndexNew);
					break;
				default:
					return;
			}
		}
//////////////ВКЛАДКИ//////////////////////////////////////////////////////////////////////////
		private void OTKWrite_Click(object sender, EventArgs e)
		{
			// Writes date, serial number, version and model from the OTK page, but only after
			// WriteSHAcode at the DQC level has returned no error.
			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class dev = LastDevTab.Tag as Dev_Universal_Class;
			// StopEx is false while periodic exchange runs, so the write is refused during
			// exchange.
			if (!dev.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			string ErrMsgData = "";
			string ErrMsgOther = "";
			// Runs for every device type. For URZ1, URZ2 and URZ3 its result is then replaced by
			// the unsupported-function text, which blocks the writes below.
			string SHA_Status = dev.WriteSHAcode(dev.psvd_DQC_lvl, Constants.psvd_DQC);
			bool ACT = dev.Type == DevBaseClass.TypeURZ1 || dev.Type == DevBaseClass.TypeURZ2 || dev.Type == DevBaseClass.TypeURZ3;
			if (ACT)
			{
				SHA_Status = "Для данного типа прибора выбранная функция не поддерживается!";
			}
			if (SHA_Status != "")
			{
				AddLogMsg(SHA_Status);
			}
			else
			{
				ErrMsgData = dev.DATEWrite(DateEdit.Value);
				if (ErrMsgData != "")
				{
					AddLogMsg(ErrMsgData);
				}
				// Serial, version and model errors go to the log as one concatenated entry; a date
				// error is logged separately.
				ErrMsgOther = dev.SNWrite((int)SNEdit.Value);
				ErrMsgOther += dev.VERWrite(VarEditOTK.Text);
				ErrMsgOther += dev.ModelWrite(ModelEditOTK.Text);
				if (ErrMsgOther != "")
				{
					AddLogMsg(ErrMsgOther);
				}
				// Re-reads the exchange parameters so the identify tab shows the device's values
				// after the write.
				if (ExchangeThread(new ThreadStart(ReadExchangeTab)))
				{
					ReFreshIdentifyTab();
				}
			}
			// Any error text from the unlock, the date write or the other writes turns the final
			// message into a warning.
			if (SHA_Status != "" || ErrMsgData != "" || ErrMsgOther != "")
			{
				MessageBox.Show(Constants.ErrWriteParam, Constants.WarningCaption, System.Windows.Forms.MessageBoxButtons.OK);
			}
			else MessageBox.Show(Constants.OkWrite, Constants.OkCaption, System.Windows.Forms.MessageBoxButtons.OK);
		}

		private void RdAdjusterReadbtn_Click(object sender, EventArgs e)
		{
			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class dev = LastDevTab.Tag as Dev_Universal_Class;
			if (!dev.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			// AdjusteRgrid is rebuilt only when ExchangeThread reports true.
			if (ExchangeThread(new ThreadStart(ReadAdjusterTab)))
			{
				ReFreshGrid(this.AdjusteRgrid, dev.AdjusterGrid.ColWidth, dev.AdjusterGrid.Grid);
			}

			// Set even when the read failed, so the edit handlers can still map this grid's cells
			// to parameters.
			AdjusteRgrid.Tag = dev.AdjusterGrid.Grid;
		}
		/// <summary>
		/// Runs as a ThreadStart through ExchangeThread. It walks the whole ParametersList but
		/// reads only Adjuster-security parameters, reports progress through Progress, and stops
		/// early when StopRW is set.
		/// </summary>
		public void ReadAdjusterTab()
		{
			Dev_Universal_Class Dev = null;
			int ErrCount = 0;
			string ErrMessage = "";
			try
			{
				if (LastDevTab == null)
				{
					AddLogMsg(Constants.ErrReadDef);
					return;
				}
				Dev = LastDevTab.Tag as Dev_Universal_Class;
				if (Dev.ParentPort.OpenPort())
				{
					StopRW = false;
					double cnt = Dev.ParametersList.Count;
					// Progress advances for every parameter, read or not. With 8 parameters the
					// step is 12.5, so the bar shows 12, 25, 37 and so on. An empty list gives an
					// infinite step, but then the loop never runs.
					double PercentDone = 100 / cnt;
					int RealDone = 1;
					foreach (Parameter_Class par in Dev.ParametersList)
					{
						Progress.SetProgressValue((int)(Math.Floor(RealDone * PercentDone)));
						ErrMessage = "";
						if (par.Security == Parameter_Class.SecurityEnum.Adjuster)
							ErrMessage = par.ReadParam();
						if (ErrMessage != "")
						{
							AddLogMsg(ErrMessage);
							ErrCount++;
						}
						// Checked after each parameter, so a stop request lets the current read
						// finish; the finally block still closes the port.
						if (StopRW)
						{
							return;
						}
						RealDone++;
					}
				}
				else
				{
					// A port that fails to open counts as an error, so the progress window ends on
					// the error text.
					ExchangeProgress(0, 247, "");
					ErrCount++;
				}
			}
			catch (Exception e)
			{
				AddLogMsg("Read adjuster thread error:  " + e.Message);
			}
			finally
			{
				// Runs on every exit, including the early returns: it closes the port if a device
				// was found, clears StopRW for the next operation, and either shows the error text
				// or hides the progress window.
				Progress.SetProgressValue(100);
				if (Dev != null)
					Dev.ParentPort.Close();
				StopRW = false;
				if (ErrCount > 0)
					Progress.SetErrorMsg(Constants.ErrReadParam);
				else Progress.FormHide();
			}
		}

		private void Init_Btn_Click(object sender, EventArgs e)
		{
			// This guard checks CurrentDevice, the tree selection, while the action targets the
			// device of LastDevTab.
			if (CurrentDevice != null && !CurrentDevice.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			if (MessageBox.Show(Constants.InitStartText, Constants.WarningCaption, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				if (LastDevTab == null)
				{
					AddLogMsg(Constants.ErrReadDef);
					return;
				}
				Dev_Universal_Class dev = LastDevTab.Tag as Dev_Universal_Class;
				string res = "";
				// Unlocks with the Adjuster-level code; as in OTKWrite_Click, URZ1 to URZ3 devices
				// get the unsupported text instead of the init.
				res = dev.WriteSHAcode(dev.psvd_Adjuster_lvl, Constants.psvd_Adjuster);
				bool ACT = dev.Type == DevBaseClass.TypeURZ1 || dev.Type == DevBaseClass.TypeURZ2 || dev.Type == DevBaseClass.TypeURZ3;
				if (ACT)
				{
					res = "Для данного типа прибора выбранная функция не поддерживается!";
				}
				if (res != "")
				{
					MessageBox.Show(res, Constants.WarningCaption, MessageBoxButtons.OK);
					AddLogMsg(res);
				}
				else
				{
					// Refresh paints the status text now, because GoINIT_ALL runs on the UI thread
					// and blocks it until it returns.
					InitText.Text = "Идёт процесс инициализации параметров...";
					InitText.Refresh();
					res = dev.GoINIT_ALL();
					InitText.Text = res;
					MessageBox.Show(res, Constants.WarningCaption, MessageBoxButtons.OK);
					AddLogMsg(res);
				}
			}
		}
		private void SaveCLB_Btn_Click(object sender, EventArgs e)
		{
			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrReadDef);
				return;
			}
			Dev_Universal_Class dev = LastDevTab.Tag as Dev_Universal_Class;
			if (!dev.StopEx)
			{
				MessageBox.Show(Constants.ExchangeStopNowText, Constants.WarningCaption, MessageBoxButtons.OK);
				return;
			}
			string res = "";
			// Uses the same unlock and URZ check as Init_Btn_Click; GoSAVE_CLB then runs
			// synchronously and its answer goes to SaveClbText, a message box and the log.
			res = dev.WriteSHAcode(dev.psvd_Adjuster_lvl, Constants.psvd_Adjuster);
			bool ACT = dev.Type == DevBaseClass.TypeURZ1 || dev.Type == DevBaseClass.TypeURZ2 || dev.Type == DevBaseClass.TypeURZ3;
			if (ACT)
			{
				res = "Для данного типа прибора выбранная функция не поддерживается!";
			}
			if (res != "")
			{
				MessageBox.Show(res, Constants.WarningCaption, MessageBoxButtons.OK);
				AddLogMsg(res);
			}
			else
			{
				SaveClbText.Text = "Идёт процесс создания копии коэффициентов...";
				SaveClbText.Refresh();
				res = dev.GoSAVE_CLB();
				SaveClbText.Text = res;
				MessageBox.Show(res, Constants.WarningCaption, MessageBoxButtons.OK);
				AddLogMsg(res);
			}
		}

//////////////////////////////////////////////// вкладки  ///////////////////////////////////
		private void GeneralTabs_SelectedTabChanged(object sender, SelectedTabChangedEventArgs e)
		{
			// GraphikTools is visible only on device tabs whose Param40XXtab is on the graph page
			// (index 2). COMsettings hides it and leaves MajorBtnToolbar unchanged.
			if (e.Tab != null)
			{
				if (e.Tab.Key == "COMsettings")
				{
					this.uToolbars.Toolbars["GraphikTools"].Visible = false;
				}

				else
				{
					this.uToolbars.Toolbars["MajorBtnToolbar"].Visible = true;
					if (Param40XXtab.SelectedIndex == 2)
					{ this.uToolbars.Toolbars["GraphikTools"].Visible = true; }
					else this.uToolbars.Toolbars["GraphikTools"].Visible = false;
				}
			}
		}

//////////////////////////////////////обменные таймеры/////////////////////////////////////
		private void timer2_Tick(object sender, System.EventArgs e)
		{
			// While the device has an exchange thread, each tick copies the latest parameter
			// values of the selected channel tab into TreeXXPnl, then moves the device's queued
			// error messages to the log.
			if (LastDevTab == null)
			{
				AddLogMsg(Constants.ErrorCaption);
				return;
			}
			try
			{
				Dev_Universal_Class dev = null;
				Parameter_Class par = null;
				if (LastDevTab.Tag is Dev_Universal_Class)
				{
					dev = LastDevTab.Tag as Dev_Universal_Class;
					if (dev.ExchangeThread != null)
					{
						// The tab index equals the ParamGrid index because ReFreshChannalsTab adds
						// tabs in ParamGrid order. The loop bounds come from TreeXXPnl, which
						// ReFreshGrid sized from that same array.
						int TabIndex = GridsTabs.SelectedTab.Index;
						Grid_Class grid = dev.ParamGrid[TabIndex] as Grid_Class;
						for (int i = 0; i < TreeXXPnl.Rows.Count; i++)
						{
							for (int j = 0; j < TreeXXPnl.Cols.Count; j++)
							{
								par = grid.Grid[i, j];
								// An unchecked ExchangeSwitch ends the row, so cells to its right
								// are not refreshed.
								if (par.Type == Parameter_Class.ParType.ExchangeSwitch && !par.BoolVal) break;
								// Only exchangeable cells with polling enabled are updated;
								// HEXedited numbers are shown as text, as in ReFreshGrid.
								if (par.Exchangeable && par.ExEnabled)
								{
									if (par.Type == Parameter_Class.ParType.Float)
										if (par.HEXedited)
											TreeXXPnl[i, j] = par.StringVal;
										else
											TreeXXPnl[i, j] = par.FloatVal;
									else
										if (par.Type == Parameter_Class.ParType.Ushort)
										if (par.HEXedited)
											TreeXXPnl[i, j] = par.StringVal;
										else
											TreeXXPnl[i, j] = par.UshortVal;
									else
											if (par.Type == Parameter_Class.ParType.Sshort)
										if (par.HEXedited)
											TreeXXPnl[i, j] = par.StringVal;
										else
											TreeXXPnl[i, j] = par.SshortVal;
									else
												if (par.Type == Parameter_Class.ParType.List)
										TreeXXPnl[i, j] = par.GetCurrListString();
									else
													if (par.Type == Parameter_Class.ParType.String)
										TreeXXPnl[i, j] = par.StringVal;
									else
														if (par.Type == Parameter_Class.ParType.Bool)
										if (par.BoolVal)
											TreeXXPnl.SetCellCheck(i, j, CheckEnum.Checked);
										else
											TreeXXPnl.SetCellCheck(i, j, CheckEnum.Unchecked);
									else
															if (par.Type == Parameter_Class.ParType.bit1 || par.Type == Parameter_Class.ParType.bit2 || par.Type == Parameter_Class.ParType.bit3 ||
															par.Type == Parameter_Class.ParType.bit4 || par.Type == Parameter_Class.ParType.bit5 || par.Type == Parameter_Class.ParType.bit6 ||
															par.Type == Parameter_Class.ParType.bit7 || par.Type == Parameter_Class.ParType.bit8 || par.Type == Parameter_Class.ParType.bit9 ||
															par.Type == Parameter_Class.ParType.bit10 || par.Type == Parameter_Class.ParType.bit11 || par.Type == Parameter_Class.ParType.bit12 ||
															par.Type == Parameter_Class.ParType.bit13 || par.Type == Parameter_Class.ParType.bit14 || par.Type == Parameter_Class.ParType.bit15 ||
															par.Type == Parameter_Class.ParType.bit16)
										if (par.BoolVal)
											TreeXXPnl.SetCellCheck(i, j, CheckEnum.Checked);
										else
											TreeXXPnl.SetCellCheck(i, j, CheckEnum.Unchecked);
								}
							}
						}
					}
					// Drained and cleared under SyncRoot, even when no exchange thread exists.
					lock (dev.LastErrMsg.SyncRoot)
					{
						foreach (string s in dev.LastErrMsg)
						{
							AddLogMsg(s);
						}
						dev.LastErrMsg.Clear();
					}
				}
			}
			catch (Exception ex)
			{
				AddLogMsg("Exchange refresh timer error:  " + ex.Message);
				return;
			}
		}

		private void timer500_Tick(object sender, EventArgs e)
		{
			{
				// Toggles the status icon on each tick. The icon is cleared if shown and restored
				// from BlinkIco only while Processing, so it blinks during a search and stays
				// blank afterwards.
				if (prBlink.Icon != null)
					prBlink.Icon = null;
				else
					if (Processing) prBlink.Icon = BlinkIco;

				lock (SearchMsg.SyncRoot)
				{
					if (SearchMsg.Count > 0)
					{
						// Each message is inserted at the top, so a batch a, b shows as b above a.
						foreach (string msg in SearchMsg)
						{
							SearchList.Items.Insert(0, msg);
						}
						SearchMsg.Clear();
					}
				}
				lock (LogMsg.SyncRoot)
				{
					if (LogMsg.Count > 0)
					{
						int SelectedIndex = LogList.SelectedIndex;
						foreach (string msg in LogMsg)
						{
							// Each line gets an HH:mm:ss stamp. Past 1000 lines the oldest is
							// dropped and SelectedIndex is shifted down, so it still points at the
							// line just added.
							SelectedIndex = LogList.Items.Add(DateTime.Now.ToString("HH:mm:ss") + " " + msg);
							while (LogList.Items.Count > 1000)
							{
								LogList.Items.RemoveAt(0);
								SelectedIndex--;
							}
						}
						// Selecting the newest line scrolls the list to it.
						LogList.SelectedIndex = SelectedIndex;
						LogMsg.Clear();
						// Releases the capacity a large batch made the list grow to.
						LogMsg.TrimToSize();
					}
				}

				// Acts only when RefreshingPort is also set. The port's tree group gets one item
				// per non-null device, with the device in the item's Tag.
				if (NeedRefreshTree)
					if (RefreshingPort != null)
					{
						try
						{
							Tree.BeginUpdate();
							// The group is looked up by the port's Name.
							UltraExplorerBarGroup tmpgrp = Tree.Groups[RefreshingPort.Name];
							if (RefreshingPort.DevicesCount > 0)
							{
								for (int iter = 0; iter < RefreshingPort.DevicesCount; iter++)
								{
									if (RefreshingPort.GetDeviceByID(iter) != null)
									{
										UltraExplorerBarItem item = tmpgrp.Items.Add("USO",
										RefreshingPort.GetDeviceByID(iter).Name);
										item.Tag = RefreshingPort.GetDeviceByID(iter);
										item.Settings.AppearancesSmall.Appearance.Image = 7;
									}
								}
							}
							Tree.Enabled = true;
							this.SearchDev.Text = "Начать поиск";
							AddLogMsg(RefreshingPort.Name + " - " + Constants.LOGendSearch + RefreshingPort.DevicesCount);
							// Clearing Processing stops the icon blink above.
							Processing = false;
							PortDevCountRefresh();
							Tree.EndUpdate();
						}
						catch (Exception ex)
						{
							AddLogMsg("RefreshDeviceOnCOM error:  " + ex.Message);
						}
						// Cleared even if the rebuild threw, so a failed rebuild is not repeated
						// on the next tick.
						NeedRefreshTree = false;
					}
				// AfterThread sets EndThread and EndDev when an exchange ends; here the exchange
				// controls go back to their idle state.
				if (EndThread)
					if (EndDev != null)
					{
						EndThread = false;
						TimerGrid.Enabled = false;
						Tree.Enabled = true;
						OprPeriodDev.Enabled = true;
						ExchangeBtn.Text = "Обмен";
						this.ExchangeBtn.Appearance = ExchangeBtn.Appearances["StartAppearance"];
						if (EndDev.LastErrMsg.Count > 0)
						{
							// The error box appears only if the exchange ended while StopEx was
							// still false, that is, not through the Stop button.
							if (!EndDev.StopEx)
								MessageBox.Show(Constants.ExchangeErrStopText, Constants.ErrorCaption, MessageBoxButtons.OK);
							lock (EndDev.LastErrMsg.SyncRoot)
							{
								foreach (string s in EndDev.LastErrMsg)
								{
									AddLogMsg(s);
								}
								EndDev.LastErrMsg.Clear();
							}
						}
						// Marking the device stopped re-enables the commands guarded by StopEx.
						EndDev.StopEx = true;
					}
			}
		}
	}
}
