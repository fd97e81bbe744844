/*
 * Builds the main window of a MODBUS configuration tool: serial ports are probed before the form
 * starts, then listed in an explorer-bar tree that drives two panels, one for port settings and
 * one for the selected device. A device search runs through the port object and reports back
 * through ExchangeProgress and RefreshDeviceOnCOM. Both log and search messages go into lists that
 * are locked on every write. Reading a device goes through ExchangeThread, which runs one worker
 * method at a time on a separate thread while a progress dialog is shown, and passes the StopRW
 * flag between them. The workers find the device through LastDevTab.Tag, so that tab must be set
 * before any read starts.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Collections;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinExplorerBar;
using Microsoft.Win32;

namespace MODBUS_config
{   
	public partial class MainForm : System.Windows.Forms.Form
	{
        [STAThread]
		private static void Main() 
		{//Инициализация главной формы
            // The splash form is shown while the ports are probed, then hidden and disposed before
            // the message loop starts.
            LogoForm L = new LogoForm();
            
            L.Show("Copyright © 2013 НПП 'Example Instruments' by John Smith, ver. 2.01.0015u, date 17.06.2024");
            // The application directory and log path are set before MainForm is constructed, in
            // case its construction relies on them.
            Constants.ApplicationDIR=Application.StartupPath;
            Constants.LOGfile=Constants.ApplicationDIR+"\\exchange.log";
            MForm = new MainForm();
            // Ports are probed before Application.Run, so SerialPorts is already filled when
            // MainForm_Load builds the tree from it.
            MForm.COMSearch();
            // Keeps the splash visible for at least three seconds after probing.
            System.Threading.Thread.Sleep(3000);
            L.Hide();
            L.Dispose();
            L = null;
            Application.Run(MForm);
		}

        #region Интерфейс

        private void MainForm_Load(object sender, System.EventArgs e)
        {
            // Tab pages 3 and 4 are captured before removal so they can be re-added below; each
            // comes back only when its marker file exists in the application directory.
            OTKpage = Param40XXtab.TabPages[3];
            AdjusterPage = Param40XXtab.TabPages[4];
            Param40XXtab.TabPages.Remove(OTKpage);
            Param40XXtab.TabPages.Remove(AdjusterPage);
            if (File.Exists(Constants.ApplicationDIR + "\\dqc.sel"))
            {
                Param40XXtab.TabPages.Add(OTKpage);
                using (FileStream F = new FileStream(Constants.ApplicationDIR + "\\dqc.sel", FileMode.Open))
                {
                    // Fills the preset Constants array with up to its own length in bytes from the
                    // file.
                    F.Read(Constants.psvd_DQC, 0, Constants.psvd_DQC.Length);
                }
            }
            if (File.Exists(Constants.ApplicationDIR + "\\adj.sel"))
            {
                Param40XXtab.TabPages.Add(AdjusterPage);
                using (FileStream F = new FileStream(Constants.ApplicationDIR + "\\adj.sel", FileMode.Open))
                {
                    F.Read(Constants.psvd_Adjuster, 0, Constants.psvd_Adjuster.Length);
                }
            }

            versionPnl.Text = prgVersion;
            UltraExplorerBarGroup gr;
            UltraExplorerBarItem it;
            //
            int i;
            // Every general tab starts hidden; RefreshCOMpnl and ReFreshUnidev make the needed one
            // visible later.
            for (i = 0; i < GeneralTabs.Tabs.Count; ++i)
                GeneralTabs.Tabs[i].Visible = false;
            uToolbars.Toolbars["GraphikTools"].Visible = false;
            // Clears the chart so it holds no series until ReFreshUnidev adds series for a device.
            uniChart.ChartGroups[0].ChartData.SeriesList.RemoveAll();
            uniChart.ChartArea.PlotArea.AlarmZones.Clear();
            uniChart.ChartGroups[0].ChartData.PointStylesList[0].SeriesIndex = -1;
            uniChart.ChartArea.AxisX.ScrollBar.Scale = 1;
            uniChart.ChartArea.AxisY.AutoMax = true;
            uniChart.ChartArea.AxisY.AutoMin = true;
            Tree.Groups.Clear();

            // One group per port, keyed by port name; SearchDev_Click later finds the group by
            // that key. The first item uses the key "COMset" and carries the port in Tag, which
            // Tree_ItemCheckStateChanging reads back.
            foreach (SerialPortClass P in SerialPorts)
            {
                gr = Tree.Groups.Add(P.Name, P.Name + " | " + P.BaudRate.ToString() + " bps");
                gr.ToolTipText = P.Name + " | " + P.BaudRate.ToString() + " bps";
                it = gr.Items.Add("COMset", "--Настройки порта--");
                it.Tag = P;
                it.Settings.AppearancesSmall.Appearance.Image = 6;
                gr.ItemSettings.HotTracking = Infragistics.Win.DefaultableBoolean.True;
                gr.ItemSettings.HotTrackStyle = ItemHotTrackStyle.Underline;
                gr.Expanded = false;
            }
            Hashtable hIM = new Hashtable();
            Hashtable hDM = new Hashtable();
            // Each pen colour index maps to its image and to a string of that many spaces, so
            // every index gets a distinct but blank text and only the colour shows; for example
            // index 2 maps to two spaces.
            for (i = 0; i < PensColorList.Images.Count; ++i)
            {
                hIM.Add(i, PensColorList.Images[i]);
                hDM.Add(i, new String(' ', i));
            }
            C1.Win.C1FlexGrid.CellStyle S = GraphGrid.Styles.Add("ColorListStyle");
            S.DataType = typeof(Int32);
            S.ImageMap = hIM;
            S.DataMap = hDM;
            S.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter;
            S.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter;
            // Shows the port and device totals in the status panel once the tree is built.
            PortDevCountRefresh();
            S = TreeXXPnl.Styles.Add("BoldCenterText");
            S.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter;
            S.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold);
            S.BackColor = System.Drawing.Color.LightGray;
            S = TreeXXPnl.Styles.Add("CenterCenter");
            S.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter;
            S = TreeXXPnl.Styles.Add("bool");
            S.DataType = typeof(bool);
            S.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter;
            S = TreeXXPnl.Styles.Add("CenterCenterUShort");
            S.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter;
            S.DataType = typeof(ushort);
            S = TreeXXPnl.Styles.Add("CenterCenterSShort");
            S.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter;
            S.DataType = typeof(short);
            S = TreeXXPnl.Styles.Add("CenterCenterFloat");
            S.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter;
            S.DataType = typeof(float);
            S = TreeXXPnl.Styles.Add("GoSelfCalibADCBtn"); //#
        }
        #endregion
        //Утилиты
        #region Утилиты
		///<summary>COM-port search</summary>
		///<remarks>В случае доступности порта на его основе создается объект<see cref="SerialPortClass"/>, ссылка для которого сохраняется в массив</remarks>
        ///<seealso cref="SerialPortClass"/>
		///<see cref="SerialPortClass.CreateSerialPort"/>
		public void COMSearch()
		{
			// Tries every name from COM1 to COM256; CreateSerialPort returns null for a port that
			// cannot be used, and only non-null objects are kept. The list is cleared first, so
			// repeated calls do not add duplicates.
			int i;
            SerialPortClass T;
			SerialPorts.Clear();
			for (i=1;i<=256;++i)
			{
				T=SerialPortClass.CreateSerialPort("COM" + i.ToString());
				if (T!=null)
					SerialPorts.Add(T);
			}
		}

        private void AddLogMsg(string Msg)
        {
            // Locked because the read worker threads call this method as well as the UI thread.
            lock (LogMsg.SyncRoot)
            {
                // Once the list holds 1000 messages, further messages are dropped rather than
                // added.
                if (LogMsg.Count < 1000)
                    LogMsg.Add(Msg);
            }//lock
        }
        #endregion
        //EVENTS
        #region Обработка событий от дерева контролов

		private void Tree_ItemCheckStateChanging(object sender, Infragistics.Win.UltraWinExplorerBar.CancelableItemEventArgs e)
		{
            // The port item only switches to the port panel, with that tab selected, after hiding
            // any open device tab.
            if (e.Item.Key == "COMset")
            {
                if (LastDevTab != null)
                {
                    LastDevTab.Visible = false;
                    LastDevTab = null;
                }
                RefreshCOMpnl(e.Item.Tag as SerialPortClass, true);
            }
            if (e.Item.Key == "USO")
            {
                // Also stores the device in CurrentDevice. The port panel is refreshed without
                // being selected, so the device tab opened next stays in front.
                DevBaseClass Dev = CurrentDevice = e.Item.Tag as DevBaseClass;
                RefreshCOMpnl(Dev.ParentPort, false);
                // The old device tab is hidden before ReFreshUnidev, because that call sets
                // LastDevTab to the new tab; in the reverse order the new tab would be hidden.
                if (LastDevTab != null)
                {
                    LastDevTab.Visible = false;
                    LastDevTab = null;
                }
                ReFreshUnidev(Dev);
            }
		}

		/// <summary>
		/// Passed to SearchDevices as a callback; it touches no controls and only stores the port
		/// and sets NeedRefreshTree.
		/// </summary>
		private void RefreshDeviceOnCOM(SerialPortClass Port)
		{
			RefreshingPort=Port;
			NeedRefreshTree=true;
		}

		/// <summary>
		/// Sums DevicesCount over all ports; for example two ports with 3 and 1 devices give "2
		/// портов; 4 устройств".
		/// </summary>
		private void PortDevCountRefresh()
		{
			int i=0;
			foreach (SerialPortClass P in SerialPorts)
			{
				i=i+P.DevicesCount;
			}
			Ucount.Text=SerialPorts.Count.ToString() + " портов; " + i.ToString() + " устройств";
		}

		private void RefreshCOMpnl(SerialPortClass Port,bool Selected)
		{
			// A null port leaves the panel unchanged.
			if (Port==null) return;
			UltraTab T=GeneralTabs.Tabs["COMsettings"];
			// The tab's Tag is set before the combos change, because the combo handlers read the
			// port from this Tag when their selection changes.
			T.Tag=Port;
			T.Text=Port.Name;
            this.BaudCombo.Text = Port.BaudRate.ToString();
            this.ParityCombo.SelectedIndex = Port.Parity;
            this.StopBitCombo.SelectedIndex = Port.StopBits;
			T.Visible=true;
			// The tab is brought to front only when asked, so a device selection can refresh the
			// port panel without taking focus.
			if (Selected==true) 
				T.Selected=Selected;
		}

		/// <summary>
		/// Puts the port on the tab back to 9600 bps, parity index 0 and stop-bit index 2, then
		/// applies the settings to the port and logs the reset.
		/// </summary>
		private void ResetBtn_Click(object sender, System.EventArgs e)
		{
			UltraTab T=GeneralTabs.Tabs["COMsettings"];
			if (T.Tag!=null) 
			{
				((SerialPortClass)T.Tag).BaudRate=9600;
				// Index 3 is the 9600 entry in the mapping used by BaudCombo_SelectedIndexChanged.
				BaudCombo.SelectedIndex=3;
                // The chained assignment writes the value to the port first and then shows the
                // same value in the combo.
                ParityCombo.SelectedIndex = ((SerialPortClass)T.Tag).Parity = 0;
                StopBitCombo.SelectedIndex = ((SerialPortClass)T.Tag).StopBits = 2;
                ((SerialPortClass)T.Tag).ReFreshCOMSettings();
				AddLogMsg(((SerialPortClass)T.Tag).Name + " - " + Constants.LOGresetCOM);
			}
		}

        /// <summary>
        /// One button both starts and stops the search; its caption tells which state the search is
        /// in.
        /// </summary>
        private void SearchDev_Click(object sender, System.EventArgs e)
        {
            // Equal bounds are accepted and search a single address.
            if (AddrLo.Value > AddrHi.Value)
            {
                MessageBox.Show("Диапазон адресов поиска указан неверно. Задайте верный диапазон и повторите попытку", "Внимание", MessageBoxButtons.OK);
                return;
            }
            UltraTab T = GeneralTabs.Tabs["COMsettings"];
            if (T.Tag != null)
            {
                SerialPortClass P = (SerialPortClass)T.Tag;
                if (SearchDev.Text != "Остановить поиск")
                {
                    AddLogMsg(P.Name + " - " + Constants.LOGstartSearch);
                    Processing = true;
                    // The port's group is rebuilt with only the settings item, checked; found
                    // devices are added to the tree later.
                    UltraExplorerBarGroup G = Tree.Groups[P.Name];
                    G.Items.Clear();
                    UltraExplorerBarItem it = G.Items.Add("COMset", "--Настройки порта--");
                    it.Tag = P;
                    it.Settings.AppearancesSmall.Appearance.Image = 6;
                    it.Checked = true;
                    // Lets the tree repaint before it is disabled for the search.
                    Application.DoEvents();
                    Tree.Enabled = false;
                    SearchList.Items.Clear();
                    // The caption changes to the stop state only if the port accepts the search
                    // request. ExchangeProgress and RefreshDeviceOnCOM receive its results.
                    if (P.SearchDevices((int)AddrLo.Value, (int)AddrHi.Value,  ExchangeProgress,  RefreshDeviceOnCOM)) 
                        SearchDev.Text = "Остановить поиск";
                }
                else
                {
                    if (MessageBox.Show("Прервать процесс поиска устройств на порте " + P.Name + "?", "Внимание", MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        // The caption returns to the start state only if the port confirms the
                        // stop, but the break is logged in either case.
                        if (P.StopSearch())
                            SearchDev.Text = "Начать поиск";
                        AddLogMsg(P.Name + " - " + Constants.LOGbreakSearch);
                    }
                }
            }
        }

        /// <summary>
        /// Turns one search or exchange result into a text line in SearchMsg. A non-empty ErrMsg
        /// takes priority over ErrCode. Codes 247 to 255 are the exchange errors named below, 0
        /// means a device answered, and any other code is shown as an error reported by the device.
        /// For example Val=5, ErrCode=254 gives "Адрес 5 - Нет ответа от прибора.".
        /// </summary>
        private void ExchangeProgress(int Val, int ErrCode, string ErrMsg)
        {
            string S = "Адрес " + Val.ToString() + " - ";
            if (ErrMsg != "")
                S = S + ErrMsg;
            else
                switch (ErrCode)
                {
                    case 0:
                        S = S + "Обнаружено MODBUS устройство.";
                        break;
                    case 247:
                        // Unlike the other cases, this replaces the whole line, dropping the
                        // address prefix; the read workers use it with address 0.
                        S = "Ошибка открытия СОМ-порта.";
                        break;
                    case 248:
                        S = S + "Прибор ответил ерундой."; break;
                    case 249:
                        S = S + "В ответе данных меньше, чем было запрошено."; break;
                    case 250:
                        S = S + "Нечетное количество байт в данных в ответе."; break;
                    case 251:
                        S = S + "Неверный код функции в ответе."; break;
                    case 252:
                        S = S + "Неверный адрес в ответе."; break;
                    case 253:
                        S = S + "Ошибка контрольной суммы в ответе."; break;
                    case 254:
                        S = S + "Нет ответа от прибора."; break;
                    case 255:
                        S = S + "Ошибка передачи запроса прибору."; break;
                    default:
                        S = S + "Прибор сообщает об ошибке - " + ErrCode.ToString(); break;
                }
            // Locked like LogMsg because the search reports results through this method.
            lock (SearchMsg.SyncRoot)
            {
                SearchMsg.Add(S);
            }//lock
        }

        #endregion

        #region Обработка событий от контролов конфигурирования порта

		private void BaudCombo_SelectedIndexChanged(object sender, System.EventArgs e)
		{
            // Any exception, such as when the tab has no port attached, is swallowed, and the
            // combo keeps whatever text it shows.
            try
            {
                UltraTab T = GeneralTabs.Tabs["COMsettings"];
                SerialPortClass P = (SerialPortClass)T.Tag;
                // A negative index means nothing is selected from the list; the text is reset to
                // the port's current rate and the switch falls to its default case.
                if (BaudCombo.SelectedIndex < 0)
                    BaudCombo.Text = P.BaudRate.ToString();
                // List positions map to rates from 1200 to 115200 bps; index 3 is 9600.
                switch (BaudCombo.SelectedIndex)
                {
                    case 0:
                        P.BaudRate = 1200;
                        break;
                    case 1:
                        P.BaudRate = 2400;
                        break;
                    case 2:
                        P.BaudRate = 4800;
                        break;
                    case 3:
                        P.BaudRate = 9600;
                        break;
                    case 4:
                        P.BaudRate = 19200;
                        break;
                    case 5:
                        P.BaudRate = 38400;
                        break;
                    case 6:
                        P.BaudRate = 57600;
                        break;
                    case 7:
                        P.BaudRate = 115200;
                        break;
                    default:
                        BaudCombo.Text = P.BaudRate.ToString();
                        break;
                }
                AddLogMsg(P.Name + " - " + Constants.LOGbaudChange + " " + BaudCombo.Text);
            }
            catch { } 
		}

		private void ParityCombo_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			UltraTab T=GeneralTabs.Tabs["COMsettings"];
			SerialPortClass P=(SerialPortClass)T.Tag;
            // With no selection, the combo is set back to the port's current parity before that
            // index is stored.
            if (ParityCombo.SelectedIndex < 0)
                ParityCombo.SelectedIndex = P.Parity;
        	P.Parity=(byte)ParityCombo.SelectedIndex;
			AddLogMsg(P.Name + " - " + Constants.LOGparityChange + " " + ParityCombo.Text);
		}

		private void StopBitCombo_SelectedIndexChanged(object sender, System.EventArgs e)
		{
            UltraTab T = GeneralTabs.Tabs["COMsettings"];
            SerialPortClass P = (SerialPortClass)T.Tag;
            // Same rule as for parity: no selection falls back to the port's current stop-bit
            // index.
            if(StopBitCombo.SelectedIndex<0)
                StopBitCombo.SelectedIndex = P.StopBits;
            P.StopBits = (byte)StopBitCombo.SelectedIndex;
            AddLogMsg(P.Name + " - " + Constants.LOGstopbitChange + " " + StopBitCombo.Text);
		}
        #endregion
        #region Обработка событий работы с устройством

        private void ReFreshUnidev(DevBaseClass Dev)
        {
            // The cast requires the device to be a Dev_Universal_Class.
            Dev_Universal_Class D=(Dev_Universal_Class)Dev;
            UltraTab T = GeneralTabs.Tabs["UniDev"];
            // LastDevTab is set first because ExchangeThread and the read workers take the device
            // from LastDevTab.Tag.
            LastDevTab = T;
            T.Text = Dev.Name;
            T.Tag = Dev;
            T.Visible = true;
            T.Selected = true;
            Param40XXtab.SelectedIndex = 0;
            TimeTimer.Enabled = false;  // смена вкладки в Mono вызывает Enter прежней вкладки после её Leave
            // Reading and chart setup happen only for a device that has a parameter grid;
            // otherwise only the tab is shown.
            if(D.ParamGrid != null)
            {
                pictureBox.Image = D.Picture;

                this.ReadAll(D);
                uniChart.ChartGroups[0].ChartData.SeriesList.RemoveAll();
                // The chart is rebuilt to hold only the series of parameters marked
                // GraphExchangeable.
                foreach (MODBUS_config.Parameter_Class P in D.ParametersList)
                    if (P.GraphExchangeable)
                        uniChart.ChartGroups[0].ChartData.SeriesList.Add(P.Serie);
            }
        }

        private void ReadAll(Dev_Universal_Class uDev)
        {
            // The time-setting page is shown only for devices that have a parameter named "year",
            // and removed otherwise.
            if (uDev.GetParameterByName("year") != null)
            {
                if (!Param40XXtab.TabPages.Contains(SetTimePage))
                    Param40XXtab.TabPages.Add(SetTimePage);
            }
            else if (Param40XXtab.TabPages.Contains(SetTimePage))
                Param40XXtab.TabPages.Remove(SetTimePage);

            AddLogMsg(Constants.MsgReadAll);
            // Identification is read only while InitGrid has no grid, and the identity tab is
            // refreshed only if that exchange succeeds. A 200 ms pause separates it from the
            // channel read.
            if ((uDev != null) && (uDev.InitGrid.Grid == null) && (ExchangeThread(ReadExchangeTab)))
            {
                ReFreshIdentifyTab();
                System.Threading.Thread.Sleep(200);
            }
            // Channel values are shown only if that exchange was not aborted.
            if (ExchangeThread(ReadChannalsTab))
                ReFreshChannalsTab(uDev);
            this.Focus();
            this.BringToFront();
        }

        /// <summary>
        /// Runs readF on a worker thread while the progress dialog is shown, and returns false when
        /// no device tab is open, an exception occurs or the user aborts. If a previous worker
        /// thread is still alive, no new work is started and true is returned.
        /// </summary>
        public bool ExchangeThread(System.Threading.ThreadStart readF)
        {
            if (LastDevTab == null)
            {
                AddLogMsg(Constants.ErrReadDef);
                return false;
            }
            try
            {
                DevBaseClass Dev = (DevBaseClass)LastDevTab.Tag;
                if (ReadWriteThread == null)
                    ReadWriteThread = new System.Threading.Thread(readF);
                if (!ReadWriteThread.IsAlive)
                {
                    // StopRW is cleared before start and set once ShowProgress returns, so a
                    // worker still running sees it at its next check and returns early.
                    StopRW = false;
                    ReadWriteThread.Start();
                    Progress.ShowProgress(this, Constants.MsgExchangeCaption, Constants.MsgRWParams + Dev.Name);
                    StopRW = true;
                    // Waits at most five seconds for the worker, then drops the thread object; a
                    // Thread cannot be started twice, so the next call must create a new one.
                    ReadWriteThread.Join(5000);
                    ReadWriteThread = null;
                    if (Progress.DialogResult == DialogResult.Abort)
                    {
                        MessageBox.Show(Constants.MsgRWAbort, Constants.MsgExchangeCaption, MessageBoxButtons.OK);
                        AddLogMsg(Constants.MsgRWAbort);
                        return false;
                    }
                }
            }
            catch (Exception e)
            {
                AddLogMsg("Read 4019 error:  " + e.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reads the identification registers in a fixed order, logging and counting each non-empty
        /// error string and moving the progress bar from 10 to 90. StopRW is checked only after the
        /// text, serial-number and software-version reads. The finally block always sets progress
        /// to 100, closes the port if a device was found, clears StopRW, and either shows an error
        /// or hides the progress form.
        /// </summary>
        private void ReadExchangeTab()
        {
            Dev_Universal_Class Dev = null;
            int ErrCount = 0;
            string Err = "";
            try
            {
                if (LastDevTab == null)
                {
                    AddLogMsg(Constants.ErrReadDef);
                    return;
                }
                Dev = (Dev_Universal_Class)LastDevTab.Tag;
                if (!Dev.ParentPort.OpenPort())
                {
                    // Reports the port-open failure through the search message list with code 247.
                    ExchangeProgress(0, 247, "");
                    ErrCount++;
                    return;
                }
                // Cleared again once the port is open, so a stop request only takes effect after
                // this point.
                StopRW = false;

                Err = Dev.MODE_INITRead();
                if (Err != "")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                Progress.SetProgressValue(10); 
                Err=Dev.TEXTRead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                if (StopRW) return;
                Progress.SetProgressValue(20); 
                Err=Dev.TypeRead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                Progress.SetProgressValue(30); 
                Err=Dev.BAUDRATERead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                Err = Dev.AddressRead();
                if (Err != "")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                Err = Dev.PARITYRead();
                if (Err != "")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                Progress.SetProgressValue(40); 
                Err=Dev.SNRead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                if (StopRW) return;
                Progress.SetProgressValue(50); 
                Err=Dev.VER_HARDRead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                Progress.SetProgressValue(60); 
                Err=Dev.VERRead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                Progress.SetProgressValue(70);
                Err=Dev.VER_SOFTRead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                if (StopRW) return;
                Progress.SetProgressValue(80); 
                Err=Dev.DATERead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
                Progress.SetProgressValue(90); 
                Err=Dev.PROTOCOLRead();
                if(Err!="")
                {
                    AddLogMsg(Err);
                    ErrCount++;
                }
            }
            catch (Exception e)
            {
                AddLogMsg("Read thread error:  " + e.Message);
            }
            finally
            {
                Progress.SetProgressValue(100);
                if(Dev!=null)
                    Dev.ParentPort.Close();
                StopRW = false;
                if (ErrCount > 0)
                    Progress.SetErrorMsg(Constants.ErrReadParam);
                else
                    Progress.FormHide();
            }
        }

        /// <summary>
        /// Copies the device data read by ReadExchangeTab into the identity controls. It is unsafe
        /// only to pass fixed byte buffers to HexToStr.
        /// </summary>
        private unsafe void ReFreshIdentifyTab()
        {
            string s = "";
            if (LastDevTab == null)
            {
                AddLogMsg(Constants.ErrReadDef);
                return;
            }
            Dev_Universal_Class D = (Dev_Universal_Class)LastDevTab.Tag;
            this.IdentGrid.Visible = false;
            this.TypeEdit.Text = D.Type.ToString();
            byte[] M = new byte[4];
            uint u = (uint)D.Model;
            // Splits the value into four bytes, lowest first; for example 0x01020304 gives M =
            // {0x04, 0x03, 0x02, 0x01}, which HexToStr turns into text in s.
            for (int i = 0; i <= 3; i++)
            {
                M[i] = (byte)(u&0xFF);
                u >>= 8;
            }
            fixed (byte* q = M) { D.ParentPort.HexToStr(q, ref s, 4); }
            this.ModelEdit.Text = this.ModelEditOTK.Text = s;
            // The same buffer and string are reused for VER, so the model text must be copied out
            // first, as it is above.
            u = D.VER;
            for (int i = 0; i <= 3; i++)
            {
                M[i] = (byte)(u&0xFF);
                u >>= 8;
            }
            fixed (byte* q = M) { D.ParentPort.HexToStr(q, ref s, 4); }
            this.VarEdit.Text = this.VarEditOTK.Text = s;
            this.InitDevLbl.Visible = D.MODE_INIT != 0;
            // Shows the raw value followed by its low and high bytes in three digits each; for
            // example 258 (0x0102) gives "258 (002,001)".
            this.VerSoftEdit.Text = D.VER_SOFT.ToString() + " (" + ((ushort)(D.VER_SOFT & 0xff)).ToString("000") + "," + ((ushort)((D.VER_SOFT & 0xff00) >> 8)).ToString("000") + ")";
            this.VerHardEdit.Text = D.VER_HARD.ToString();
            this.Date.Text = this.DateEdit.Text = D.DATE.ToString("dd.MM.yy");
            this.SerialEdit.Text = D.SN.ToString();
            this.SNEdit.Value = D.SN;
            this.TEXTEdit.Text = D.TEXT;
            this.BoudCombo.Text = D.visBaudRate.ToString();
            this.Addressedit.Value = D.visAddress;
            // A parity index outside the combo's list disables the combo instead of selecting an
            // entry.
            if (D.visParity < this.ParityDevCombo.Items.Count)
            {
                this.ParityDevCombo.Enabled = true;
                this.ParityDevCombo.SelectedIndex = D.visParity;
            }
            else this.ParityDevCombo.Enabled = false;
            // An out-of-range protocol leaves the previous selection unchanged.
            if (D.PROTOCOL < this.Protocoltype.Items.Count)
                this.Protocoltype.SelectedIndex = D.PROTOCOL;
        }

        /// <summary>
        /// Worker for ExchangeThread that reads every parameter of the device in list order. It has
        /// the same open, stop and finally rules as ReadExchangeTab, but checks StopRW after every
        /// parameter.
        /// </summary>
        public void ReadChannalsTab()
        {
            Dev_Universal_Class Dev = null;
            int ErrCount = 0;
            string Err = "";
            try
            {
                if (LastDevTab == null)
                {
                    AddLogMsg(Constants.ErrReadDef);
                    return;
                }
                Dev = (Dev_Universal_Class)LastDevTab.Tag;
                if (!Dev.ParentPort.OpenPort())
                {
                    ExchangeProgress(0, 247, "");
                    ErrCount++;
                    return;
                }
                StopRW = false;

                // Each parameter moves the bar by 100/count; for example with 4 parameters k=25
                // and the bar shows 25, 50, 75 and 100. With an empty list the loop does not run.
                double cnt = Dev.ParametersList.Count, k = 100.0 / cnt;
                int i = 1;
                foreach (Parameter_Class Par in Dev.ParametersList)
                {
                    Progress.SetProgressValue((int)Math.Floor(i * k));
                    Err = Par.ReadParam();
                    if (Err != "")
                    {
                        AddLogMsg(Err);
                        ErrCount++;
                    }
                    if (StopRW)
                        return;
                    i++;
                }
            }
            catch (Exception E)
            {
                AddLogMsg("Read " + Dev.Name + " param`s thread error:  " + E.Message);
            }
            finally
            {
                Progress.SetProgressValue(100);
                if (Dev != null)
                    Dev.ParentPort.Close();
                StopRW = false;
                if (ErrCount > 0)
                    Progress.SetErrorMsg(Constants.ErrReadParam);
                else
                    Progress.FormHide();
            }
        }
        #endregion
	}
}
