// One test per job of MODBUS_config (shared/JOBS.md), through MainForm's controls and handlers against the device stand-in.
using System;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Windows.Forms;
using C1.Win.C1Chart;
using C1.Win.C1FlexGrid;
using C1.Win.C1Input;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinTabControl;
using Xunit;

namespace MODBUS_config.Tests
{
	public class JobTests
	{
		/// <summary>
		/// Reads a field of any object by reflection through Ui.Field, whether private or public,
		/// instance or static. Ui.Field walks up the base types and throws MissingFieldException
		/// when none of them declares the name.
		/// </summary>
		static T F<T>(object o, string name) { return (T)Ui.Field(o, name); }

		[Fact]
		public void Start_FindsThePortAndShowsItsGroup()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					SerialPortClass p = (SerialPortClass)ui.F.SerialPorts.Cast<object>().Single();
					Assert.Equal(Line.Port, p.Name);
					UltraExplorerBarItem it = ui.Items().Single();
					Assert.Equal("--Настройки порта--", it.Text);
					Assert.Same(p, it.Tag);
					Assert.Equal("1 портов; 0 устройств", ui.Get<StatusBarPanel>("Ucount").Text);
					Assert.StartsWith("ver. 1.", ui.Get<StatusBarPanel>("versionPnl").Text);
					// a full log list drops its first line for each new one and selects the new one
					ListBox log = ui.Get<ListBox>("LogList");
					// Starting at the current count fills the list to exactly 1000 lines, however
					// many lines start-up logged, so the next message meets a full list.
					for (int i = log.Items.Count; i < 1000; i++)
						log.Items.Add("");
					ui.Call("AddLogMsg", "последнее");
					// The new line at index 999 shows that the list stayed at 1000 lines after its
					// first line was dropped.
					ui.WaitFor(() => log.SelectedIndex == 999 && ((string)log.Items[999]).EndsWith("последнее"));
					// After 600 ms more of message pumping, the text must appear exactly once, so
					// AddLogMsg added it only once.
					ui.Pump(600);
					Assert.Equal(1, log.Items.Cast<string>().Count(s => s.EndsWith("последнее")));
				});
		}

		[Fact]
		public void PortSettings_TakeEffectAreLoggedAndReset()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					SerialPortClass p = (SerialPortClass)ui.Items()[0].Tag;
					// Choosing the first tree item, the port item, brings up the COM settings tab.
					ui.Choose(ui.Items()[0]);
					Assert.True(ui.Get<UltraTabControl>("GeneralTabs").Tabs["COMsettings"].Selected);
					// Indices 4, 2 and 0 of the three combos give 19200 baud, even parity and one
					// stop bit, as the check on the opened port shows.
					ui.Get<ComboBox>("BaudCombo").SelectedIndex = 4;
					ui.Get<ComboBox>("ParityCombo").SelectedIndex = 2;
					ui.Get<ComboBox>("StopBitCombo").SelectedIndex = 0;
					// OpenPort applies the chosen settings to the SerialPort held in the private
					// field snP, which is read here by reflection.
					p.OpenPort();
					SerialPort sp = F<SerialPort>(p, "snP");
					Assert.Equal((19200, Parity.Even, StopBits.One), (sp.BaudRate, sp.Parity, sp.StopBits));
					p.Close();
					Assert.False(p.PortIsOpened());
					// Each change is logged with the port name, the setting's log text and the new
					// value.
					ui.WaitFor(() => ui.Logged("COM7 - " + Constants.LOGbaudChange + " 19200") && ui.Logged(Constants.LOGparityChange + " четный") && ui.Logged(Constants.LOGstopbitChange + " 1"));
					ui.Click("ResetBtn");
					// Reset brings back 9600 baud, parity 0 and stop bits 2 as SerialPortClass
					// stores them, and it logs the reset.
					Assert.Equal((9600u, (byte)0, (byte)2), (p.BaudRate, p.Parity, p.StopBits));
					ui.WaitFor(() => ui.Logged(Constants.LOGresetCOM));
				});
		}

		[Fact]
		public void Search_FindsBothDevices_RefusesAReversedRange_StopsOnRequest()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					// Ui.Search chooses the port item, sets the range and waits until Processing
					// is false. With a reversed range, the search refuses at once with a single
					// range message.
					ui.Search(3, 1);
					Assert.StartsWith("Диапазон адресов поиска указан неверно", ui.Msgs.Single());
					ui.Search(1, 3);
					Assert.Equal(new[] { "Образец 4000", "Образец 4000" }, ui.Items().Where(i => i.Key == "USO").Select(i => i.Text));
					Assert.Equal("1 портов; 2 устройств", ui.Get<StatusBarPanel>("Ucount").Text);
					ListBox list = ui.Get<ListBox>("SearchList");
					ui.WaitFor(() => list.Items.Count == 3);
					// The search list puts the newest result on top, so address 3, tried last and
					// unanswered, comes first.
					Assert.Equal(new[] { "Адрес 3 - Нет ответа от прибора.", "Адрес 2 - Обнаружено MODBUS устройство.", "Адрес 1 - Обнаружено MODBUS устройство." }, list.Items.Cast<string>());
					// The end-of-search log line carries the number of devices found, here 2.
					ui.WaitFor(() => ui.Logged(Constants.LOGendSearch + "2"));

					// Widening the range to 247 makes a search long enough to interrupt. The
					// second click while it runs asks whether to break it, and the harness answers
					// Yes by default.
					ui.Get<NumericUpDown>("AddrHi").Value = 247;
					ui.Click("SearchDev");
					ui.WaitFor(() => list.Items.Count >= 4);
					ui.Click("SearchDev");
					ui.WaitFor(() => !ui.Get<bool>("Processing"));
					Assert.Equal("Прервать процесс поиска устройств на порте COM7?", ui.Msgs.Last());
					// Fewer than 20 results shows that the search stopped well before address 247.
					Assert.True(list.Items.Count < 20);
					Assert.True(ui.Logged(Constants.LOGbreakSearch));
				});
		}

		[Fact]
		public void OpenDevice_ReadsIdentificationAndParameters()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					// Open searches addresses 1..2 and chooses the device at address 1, which
					// reads its identification and parameters. No message box may appear during
					// this.
					Dev_Universal_Class d = ui.Open(1);
					Assert.Empty(ui.Msgs);
					Assert.Equal("Образец 4000", ui.Get<UltraTabControl>("GeneralTabs").Tabs["UniDev"].Text);
					Assert.Equal(new[] { "4000", "12345", "40000001", "00000001", "DEVICE 1", "9600", "17.05.24" },
						new[] { "TypeEdit", "SerialEdit", "ModelEdit", "VarEdit", "TEXTEdit", "BoudCombo", "Date" }.Select(n => ui.Get<Control>(n).Text.Trim()));
					Assert.Equal(1, ui.Get<NumericUpDown>("Addressedit").Value);
					Assert.Equal(new DateTime(2024, 5, 17), d.DATE);
					Assert.Equal(new[] { "Измерение", "Настройки" }, ui.Get<UltraTabStripControl>("GridsTabs").Tabs.Select(t => t.Text));
					C1FlexGrid g = ui.Get<C1FlexGrid>("TreeXXPnl");
					// In the measurement grid, column 2 holds the values, each typed as its
					// parameter is: row 1 a float, row 2 a ushort.
					Assert.Equal(23.5f, g[1, 2]);
					Assert.Equal((ushort)1234, g[2, 2]);
					Assert.Contains(ui.Get<TabPage>("SetTimePage"), ui.Get<TabControl>("Param40XXtab").TabPages.Cast<TabPage>());
					// Opening the device gives the chart two series.
					Assert.Equal(2, ui.Get<C1Chart>("uniChart").ChartGroups[0].ChartData.SeriesList.Count);
				});
		}

		[Fact]
		public void IdentificationTab_WritesTextBlinksRestartsAndMovesTheAddress()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					Dev_Universal_Class d = ui.Open(1);
					var text = ui.Get<UltraTextEditor>("TEXTEdit");
					var key = new KeyPressEventArgs('Я');
					// OnKeyPress is invoked by reflection because no keyboard is used. A Cyrillic
					// letter comes back Handled, so the identification text editor refuses it.
					typeof(Control).GetMethod("OnKeyPress", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(text, new object[] { key });
					Assert.True(key.Handled);
					text.Text = "NEW TEXT";
					ui.Click("TEXTWrBtn");
					// Clearing the field before rereading the identification shows that the new
					// text came back from the device and not from the editor.
					text.Text = "";
					ui.Click("RdIdentify4019btn");
					Assert.Equal("NEW TEXT", text.Text.Trim());
					ui.Click("BLINKdev");
					ui.Click("RESETdev");
					ui.Get<NumericUpDown>("Addressedit").Value = 5;
					// After the address write, d.Address, the address read back and visAddress all
					// end at 5.
					ui.Click("WrExBtn");
					// The messages come in this order: the text write, the blink, the reset
					// question and its result, and the address write question. The harness answers
					// each question with Yes.
					Assert.Equal(new[] { "Запись успешно завершена.", "Модуль мигает.", Constants.MsgReset, "Устройство перезапущено.", Constants.MsgWriteQ }, ui.Msgs);
					Assert.Equal(5, d.Address);
					Assert.Equal("", d.AddressRead());
					Assert.Equal(5, d.visAddress);
				});
		}

		[Fact]
		public void ParameterGrid_WritesEditsRestoresRefusedOnesAndRunsCommands()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					Dev_Universal_Class d = ui.Open(1);
					// Tab 1 of Param40XXtab together with tab 1 of GridsTabs shows the settings
					// grid in TreeXXPnl, where column 1 holds the values.
					ui.Get<TabControl>("Param40XXtab").SelectedIndex = 1;
					ui.Pump(100);
					var tabs = ui.Get<UltraTabStripControl>("GridsTabs");
					tabs.SelectedTab = tabs.Tabs[1];
					ui.Pump(50);
					C1FlexGrid g = ui.Get<C1FlexGrid>("TreeXXPnl");
					Assert.Equal(1.25f, g[1, 1]);
					// Ui.Edit runs BeforeEdit, the assignment and AfterEdit, as an edit in the
					// grid would. Text in a number cell gives "Incorrect value type." and the cell
					// goes back to its previous value, 100.
					ui.Edit(g, 8, 1, "x");
					Assert.Equal((ushort)100, g[8, 1]);
					ui.Edit(g, 1, 1, 2.5f);
					// Zeroing the local value before the refresh proves that the 2.5 written by
					// the edit came back from the device.
					d.GetParameterByName("gain").FloatVal = 0;
					ui.Click("ReFreshGridBtn");
					Assert.Equal(2.5f, d.GetParameterByName("gain").FloatVal);
					// The parameter's command button GoGoBtn runs the blink command and reports
					// success.
					ui.Click(d.GetParameterByName("blink").GoGoBtn);
					// Each of the following buttons asks a question first, answered Yes, and then
					// reports its result. This gives the message pairs below, in this order.
					ui.Click("WrParamBtn");
					ui.Click("DEFAULT_SET");
					ui.Click("VERIFY_CLB");
					ui.Click("RESTORE_CLB");
					Assert.Equal(new[] { "Incorrect value type.", "Процесс успешно завершен.", Constants.WriteAllStartText, Constants.OkWrite,
						Constants.MsgDef, "Заводские установки записаны.", Constants.MsgVerify, "Коэффициенты совпадают.",
						Constants.MsgRestore, "Калибровочные коэффициенты восстановлены." }, ui.Msgs);
				});
		}

		[Fact]
		public void WriteAll_ToALostDeviceSaysTheWriteFailedInAWholeProgressWindow()
		{
			using (var line = new Line())
				Ui.Run(ui =>
				{
					ui.Open(1);
					line.Unplug();
					ui.Click("WrParamBtn");
					// The harness records the label text of a finished progress window, so the
					// write-all question is followed by the write error shown there.
					Assert.Equal(new[] { Constants.WriteAllStartText, Constants.ErrWriteParam }, ui.Msgs);
					ProgressForm p = F<ProgressForm>(ui.F, "Progress");
					// The abort button must lie within the client area, which shows the whole
					// window was kept when it displayed the error.
					Assert.InRange(F<Button>(p, "AbortBtn").Bottom, 0, p.ClientSize.Height);
				});
		}

		[Fact]
		public void PeriodicExchange_UpdatesTheGridStopsAndEndsOnALostDevice()
		{
			using (var line = new Line())
				Ui.Run(ui =>
				{
					Dev_Universal_Class d = ui.Open(1);
					ui.Get<TabControl>("Param40XXtab").SelectedIndex = 1;
					C1FlexGrid g = ui.Get<C1FlexGrid>("TreeXXPnl");
					var button = ui.Get<Control>("ExchangeBtn");
					// A period of 0.2 keeps the wait for polled values short.
					ui.Get<C1NumericEdit>("OprPeriodDev").Value = 0.2;
					ui.Click(button);
					// While the exchange runs the button reads Стоп, and it reads Обмен again once
					// the exchange ends.
					Assert.Equal("Стоп", button.Text);
					// Zeroing the cell and waiting for 23.5 to return shows that polling rewrites
					// the grid. The temp series must also gain at least three points.
					g[1, 2] = 0f;
					int n = d.GetParameterByName("temp").Serie.X.Length;
					ui.WaitFor(() => 23.5f.Equals(g[1, 2]) && d.GetParameterByName("temp").Serie.X.Length >= n + 3);
					ui.Click(button);
					ui.WaitFor(() => button.Text == "Обмен");
					// Stopping by hand sets StopEx and shows no message.
					Assert.True(d.StopEx);
					Assert.Empty(ui.Msgs);

					ui.Click(button);
					line.Unplug();
					// With the device gone, the exchange ends by itself, and its only message is
					// ExchangeErrStopText.
					ui.WaitFor(() => button.Text == "Обмен");
					Assert.Equal(Constants.ExchangeErrStopText, ui.Msgs.Single());
				});
		}

		[Fact]
		public void Graph_DrawsPolledValuesAndItsToolsSetTheChart()
		{
			using (var line = new Line())
				Ui.Run(ui =>
				{
					Dev_Universal_Class d = ui.Open(1);
					Parameter_Class temp = d.GetParameterByName("temp");
					C1Chart chart = ui.Get<C1Chart>("uniChart");
					// Tab 2 of Param40XXtab is the graph page, and choosing it makes the
					// GraphikTools toolbar visible.
					ui.Get<TabControl>("Param40XXtab").SelectedIndex = 2;
					ui.Pump(50);
					Assert.True(ui.Get<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>("uToolbars").Toolbars["GraphikTools"].Visible);
					// The value read on opening is already the last point of the temp series,
					// before any exchange has run.
					Assert.Equal(23.5f, temp.Serie.Y[temp.Serie.Y.Length - 1]);
					C1FlexGrid gg = ui.Get<C1FlexGrid>("GraphGrid");
					// Row 0 of GraphGrid names the parameters, so column 1 is temp. AfterEdit is
					// called by hand after each change, as an edit in the grid would run it.
					Assert.Equal(new object[] { "temp", "count" }, new[] { gg[0, 1], gg[0, 2] });
					gg.SetCellCheck(2, 1, CheckEnum.Unchecked);
					ui.Call("GraphGrid_AfterEdit", gg, new RowColEventArgs(2, 1));
					gg[3, 1] = 5;
					ui.Call("GraphGrid_AfterEdit", gg, new RowColEventArgs(3, 1));
					// Unchecking row 2 excludes the series from the chart, and the 5 put in row 3
					// becomes temp.color.
					Assert.Equal((SeriesDisplayEnum.Exclude, (byte)5), (temp.Serie.Display, temp.color));

					var tools = ui.Get<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>("uToolbars").Tools;
					bool On(string key) => ((Infragistics.Win.UltraWinToolbars.StateButtonTool)tools[key]).Checked;
					// Ui.Tool calls the manager's private Click, which toggles a StateButtonTool
					// and then raises ToolClick. The two passes check both the on and the off
					// state of anti-aliasing and of the legend.
					for (int i = 0; i < 2; i++)
					{
						ui.Tool("AntiAliasTool");
						ui.Tool("LegendTool");
						Assert.Equal((On("AntiAliasTool"), On("LegendTool")), (chart.UseAntiAliasedGraphics, chart.Legend.Visible));
					}
					// Each zoom or pan mode is checked through the modifier keys of the chart's
					// interaction actions, in their order.
					string Keys() => string.Join(",", chart.Interaction.Actions.Select(a => a.Modifier));
					ui.Tool("ZoomingTool");
					Assert.Equal("Control,None,Shift,Alt", Keys());
					ui.Tool("SqZoomTool");
					// Choosing square zoom unchecks the zoom tool.
					Assert.False(On("ZoomingTool"));
					Assert.Equal("Alt,Control,Shift,None", Keys());
					ui.Tool("PanTool");
					Assert.Equal("Shift,Control,None,Alt", Keys());
					chart.ChartArea.AxisX.AutoMax = chart.ChartArea.AxisY.AutoMin = false;
					// Zoom-all turns automatic scaling back on for the axes, and XautoMaxtool then
					// does it for the X maximum alone.
					ui.Tool("sZoomAllTool");
					Assert.True(chart.ChartArea.AxisX.AutoMax && chart.ChartArea.AxisY.AutoMin);
					chart.ChartArea.AxisX.AutoMax = false;
					ui.Tool("XautoMaxtool");
					Assert.True(chart.ChartArea.AxisX.AutoMax);
					// The harness types FileName into the save dialog. A bitmap of over 1000 bytes
					// shows that the chart was drawn into the file.
					ui.FileName = line.Dir + "/chart.bmp";
					ui.Tool("ImageFileTool");
					ui.WaitFor(() => File.Exists(ui.FileName) && new FileInfo(ui.FileName).Length > 1000);
					// Clearing all series empties the temp series.
					ui.Tool("ClearAllSeriesTool");
					Assert.Equal(0, temp.Serie.X.Length);
				});
		}

		[Fact]
		public void ProjectFile_SavesLoadsAndRefusesAnotherType()
		{
			using (var line = new Line())
				Ui.Run(ui =>
				{
					Dev_Universal_Class d = ui.Open(1);
					// Joins the four values of every parameter into one string, so the whole set
					// can be compared at once.
					string Values() => string.Join("|", d.ParametersList.Cast<Parameter_Class>().Select(p => $"{p.FloatVal} {p.UshortVal} {p.StringVal} {p.BoolVal}"));
					string saved = Values();
					ui.FileName = line.Dir + "/dev.prj";
					ui.Tool("SaveBtn");
					ui.WaitFor(() => File.Exists(ui.FileName));
					string[] lines = File.ReadAllLines(ui.FileName);
					// The project file starts with a header line, followed by the device type.
					Assert.Equal(new[] { "Zalvorio modbus_config project file", "4000" }, lines.Take(2));
					foreach (Parameter_Class p in d.ParametersList)
					{
						// Every value is changed, with the bool flipped, so loading must bring
						// back each one.
						p.FloatVal = 7; p.UshortVal = 7; p.StringVal = "7"; p.BoolVal = !p.BoolVal;
					}
					ui.Tool("LoadBtn");
					Assert.Equal(saved, Values());
					// Loading also refreshes the grid, not only the parameter objects.
					Assert.Equal(23.5f, ui.Get<C1FlexGrid>("TreeXXPnl")[1, 2]);

					// A file naming another type must be refused with a single message, leaving
					// the values as they were, here gain at 7.
					lines[1] = "4001";
					File.WriteAllLines(ui.FileName, lines);
					d.GetParameterByName("gain").FloatVal = 7;
					ui.Tool("LoadBtn");
					Assert.Equal("Неверный формат файла. Файл повреждён или принадлежит другому типу прибора.", ui.Msgs.Single());
					Assert.Equal(7, d.GetParameterByName("gain").FloatVal);

					// a file that holds fewer values than the type has parameters: writing them all fails
					File.WriteAllLines(ui.FileName, lines.Take(2).Select(l => l.Replace("4001", "4000")));
					ui.Tool("LoadBtn");
					ui.Click("WrParamBtn");
					Assert.Equal(Constants.ErrWriteParam, ui.Msgs.Last());
				});
		}

		[Fact]
		public void LogSettings_TurnTheExchangeLogOnAndOff()
		{
			using (var line = new Line())
				Ui.Run(ui =>
				{
					string log = line.Dir + "/x.log";
					bool on = true;
					string shown = null;
					// The handler plays the log settings window. It records the path shown, sets
					// the path, the switch and the length, and closes the window with OK.
					ui.OnForm = f =>
					{
						shown = F<TextBox>(f, "LOGfileEdit").Text;
						F<TextBox>(f, "LOGfileEdit").Text = log;
						F<CheckBox>(f, "EnableLOGCheck").Checked = on;
						F<NumericUpDown>(f, "LOGLengthEdit").Value = 3;
						f.DialogResult = DialogResult.OK;
					};
					ui.Tool("LOGTool");
					// The window first shows the path that Line set (Dir plus "\\exchange.log"),
					// and the switch turns logging on.
					Assert.Equal((line.Dir + "\\exchange.log", true), (shown, Constants.EnableLOG));
					ui.Search(1, 1);
					string[] lines = File.ReadAllLines(log);
					// The one-address search leaves three lines, the last two being the request
					// sent on COM7 and the answer received.
					Assert.Equal(3, lines.Length);
					Assert.EndsWith("COM7 >> 01 03 00 D2 00 02 64 32", lines[1]);
					Assert.EndsWith("COM7 << 01 03 04 01 00 00 40 FA 3F", lines[2]);
					on = false;
					ui.Tool("LOGTool");
					// The second time, the window shows the path set before, and logging is turned
					// off.
					Assert.Equal((log, false), (shown, Constants.EnableLOG));
					File.Delete(log);
					ui.Search(1, 1);
					// With logging off, a new search does not create the file again.
					Assert.False(File.Exists(log));
				});
		}

		[Fact]
		public void OtkPage_WritesIdentificationUnderThePasswordAndRereadsTheAdjusterGrid()
		{
			using (var line = new Line())
			{
				// The password file is written in the folder that Line made current before
				// MainForm starts. Its text ends up in Constants.psvd_DQC, and the OTK page is
				// shown.
				File.WriteAllText(line.Dir + "/dqc.sel", "otk-password");
				Ui.Run(ui =>
				{
					Assert.Contains(ui.Get<TabPage>("OTKpage"), ui.Get<TabControl>("Param40XXtab").TabPages.Cast<TabPage>());
					Assert.Equal("otk-password", System.Text.Encoding.ASCII.GetString(Constants.psvd_DQC, 0, 12));
					Dev_Universal_Class d = ui.Open(1);
					ui.Get<DateTimePicker>("DateEdit").Value = new DateTime(2025, 3, 4);
					ui.Get<C1NumericEdit>("SNEdit").Value = 777;
					ui.Get<UltraTextEditor>("VarEditOTK").Text = "00000002";
					ui.Get<UltraTextEditor>("ModelEditOTK").Text = "40000002";
					// OTKWrite writes the date, serial number, variant and model under that
					// password. The identification fields then show them, with the date as
					// dd.MM.yy.
					ui.Click("OTKWrite");
					Assert.Equal(Constants.OkWrite, ui.Msgs.Single());
					Assert.Equal(new[] { "777", "40000002", "00000002", "04.03.25" },
						new[] { "SerialEdit", "ModelEdit", "VarEdit", "Date" }.Select(n => ui.Get<Control>(n).Text));

					// Zeroing kA before the reread shows that the adjuster grid and its parameter
					// came back from the device. The grid's Tag holds its parameters as a
					// two-dimensional array.
					d.GetParameterByName("kA").FloatVal = 0;
					ui.Click("RdHiden4019btn");
					C1FlexGrid g = ui.Get<C1FlexGrid>("AdjusteRgrid");
					Assert.Equal(1.5f, g[1, 1]);
					Assert.IsType<Parameter_Class[,]>(g.Tag);
				});
			}
		}

		[Fact]
		public void AdjusterPage_InitialisesSavesCalibrationAndWritesProtectedValues()
		{
			using (var line = new Line())
			{
				// The adj.sel file makes the adjuster page appear.
				File.WriteAllText(line.Dir + "/adj.sel", "adj-password");
				Ui.Run(ui =>
				{
					Assert.Contains(ui.Get<TabPage>("AdjusterPage"), ui.Get<TabControl>("Param40XXtab").TabPages.Cast<TabPage>());
					Dev_Universal_Class d = ui.Open(1);
					ui.Click("INIT_Btn");
					ui.Click("SaveCLBBtn");
					// Init asks first (InitStartText, answered Yes) and then reports, after which
					// the calibration backup reports success.
					Assert.Equal(new[] { Constants.InitStartText, "Параметры инициализированы.", "Резервная копия калибровочных коэффициентов создана успешно." }, ui.Msgs);
					C1FlexGrid g = ui.Get<C1FlexGrid>("AdjusteRgrid");
					Assert.Equal((ushort)512, g[2, 1]);
					// Editing the grid writes kA to the device: after kA is zeroed locally,
					// ReadParam brings 2 back, and the edit adds no message.
					ui.Edit(g, 1, 1, 2f);
					Parameter_Class kA = d.GetParameterByName("kA");
					kA.FloatVal = 0;
					Assert.Equal("", kA.ReadParam());
					Assert.Equal(2f, kA.FloatVal);
					Assert.Equal(3, ui.Msgs.Count);
				});
			}
		}

		[Fact]
		public void TimePage_ShowsTheDeviceTimeAndSyncsItToThePc()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					TabPage page = ui.Get<TabPage>("SetTimePage");
					// Entering the time page before any device is chosen does not start the clock
					// timer.
					ui.Call("SetTimePage_Enter", page, EventArgs.Empty);
					Assert.False(ui.Get<Timer>("TimeTimer").Enabled);
					Dev_Universal_Class d = ui.Open(1);
					ui.Get<TabControl>("Param40XXtab").SelectedTab = page;
					ui.Call("SetTimePage_Enter", page, EventArgs.Empty);
					Label dev = ui.Get<Label>("TimeDevLbl");
					ui.WaitFor(() => dev.Text == "17.05.2024   12:30:00");
					ui.Click("TimeSyncBtn");
					Assert.Equal("Время успешно синхронизировано.", ui.Msgs.Last());
					// After the sync, the device clock must read within -1 to 5 seconds of the
					// PC's clock.
					ui.WaitFor(() => dev.Text.StartsWith(DateTime.Now.ToString("dd.MM.yyyy")));
					DateTime t = DateTime.ParseExact(dev.Text, "dd.MM.yyyy   HH:mm:ss", null);
					Assert.InRange((DateTime.Now - t).TotalSeconds, -1, 5);
					// Writing 0 to the month parameter makes the device time invalid, and the
					// label says so.
					Assert.Equal("", d.GetParameterByName("mnth").WriteParam((ushort)0));
					ui.WaitFor(() => dev.Text == "Некорректное время");
					ui.Call("SetTimePage_Leave", page, EventArgs.Empty);
				});
		}

		[Fact]
		public void TimePage_StopsReadingTheClockWhenAnotherDeviceIsChosen()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					ui.Open(1);
					ui.Get<TabControl>("Param40XXtab").SelectedTab = ui.Get<TabPage>("SetTimePage");
					Timer timer = ui.Get<Timer>("TimeTimer");
					Assert.True(timer.Enabled);
					// Choosing the other device while the time page is open stops the clock timer.
					ui.Choose(ui.Items().First(i => i.Key == "USO" && ((DevBaseClass)i.Tag).Address == 2));
					Assert.False(timer.Enabled);
					ui.Choose(ui.Items()[0]);
					// Pumping for over a second lets any timer ticks run. An exception in a
					// handler lands in the errors that Ui.Run checks after the body.
					ui.Pump(1200);
				});
		}

		[Fact]
		public void HelpMenu_ShowsTheAboutWindow()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					// HelpmenuBtn is a popup, and clicking its AboutMBtn shows the about window.
					ui.Tool("HelpmenuBtn");
					ui.Tool("AboutMBtn");
					LogoForm about = ui.Get<LogoForm>("AboutWindow");
					Assert.True(about.Visible);
					Assert.StartsWith("Copyright", F<Label>(about, "TextLbl").Text);
				});
		}

		[Fact]
		public void Closing_StopsTheExchange()
		{
			using (new Line())
				Ui.Run(ui =>
				{
					Dev_Universal_Class d = ui.Open(1);
					// The exchange starts with StopEx false.
					ui.Click("ExchangeBtn");
					Assert.False(d.StopEx);
					ui.F.Close();
					// Closing the form must end the exchange: the thread field is cleared and
					// StopEx is set.
					ui.WaitFor(() => d.ExchangeThread == null);
					Assert.True(d.StopEx);
				});
		}
	}
}
