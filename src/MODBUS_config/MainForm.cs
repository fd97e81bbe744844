/*
 * Builds the main window's controls, layout, toolbars and timers, wiring their events to handlers.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace MODBUS_config
{
	public partial class MainForm : Form
	{
		/// <summary>
		/// Layout stays suspended until every control is configured, then resumes once.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
			Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab5 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab6 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab7 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance("StartAppearance", 7396626);
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance("StopAppearance", 7410485);
			Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolTip.UltraToolTipInfo ultraToolTipInfo1 = new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Инициализировать все параметры", Infragistics.Win.ToolTipImage.Default, null, Infragistics.Win.DefaultableBoolean.Default);
			Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolTip.UltraToolTipInfo ultraToolTipInfo2 = new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Создать резервную копию калибровочных коэффициентов", Infragistics.Win.ToolTipImage.Default, null, Infragistics.Win.DefaultableBoolean.Default);
			Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance() ;
			Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup1 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
			Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem1 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
			Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem2 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
			Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup ultraExplorerBarGroup2 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup();
			Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem ultraExplorerBarItem3 = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem();
			Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab8 = new Infragistics.Win.UltraWinTabControl.UltraTab(true);
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab9 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance44 =  new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("MainMenuBar");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("FileMenu");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("HelpMenu");
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("MajorBtnToolbar");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LoadBtn");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveBtn");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOGTool");
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar3 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("GraphikTools");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("AntiAliasTool", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("LegendTool", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ZoomingTool", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("SqZoomTool", "");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("sZoomAllTool");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("XautoMaxtool");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ClearAllSeriesTool");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("PanTool", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool6 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("sAlignVisTool", "");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ImageFileTool");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("FileMenu");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LoadBtn");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveBtn");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("HelpMenu");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("HelpmenuBtn");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("AboutMBtn");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LoadBtn");
			Infragistics.Win.Appearance appearance46 =  new Infragistics.Win.Appearance() ;
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveBtn");
			Infragistics.Win.Appearance appearance49 =  new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool7 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("AntiAliasTool", "");
			Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool8 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("LegendTool", "");
			Infragistics.Win.Appearance appearance51 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool9 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ZoomingTool", "");
			Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool10 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("SqZoomTool", "");
			Infragistics.Win.Appearance appearance53 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("sZoomAllTool");
			Infragistics.Win.Appearance appearance54 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool11 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("PanTool", "");
			Infragistics.Win.Appearance appearance55 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool12 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("sAlignVisTool", "");
			Infragistics.Win.Appearance appearance56 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ImageFileTool");
			Infragistics.Win.Appearance appearance57 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("HelpmenuBtn");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("AboutMBtn");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOGTool");
			Infragistics.Win.Appearance appearance58 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("XautoMaxtool");
			Infragistics.Win.Appearance appearance59 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ClearAllSeriesTool");
			Infragistics.Win.Appearance appearance60 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance61 = new Infragistics.Win.Appearance();
            this.COMsettingsTab = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.SearchList = new System.Windows.Forms.ListBox();
            this.AddrHi = new System.Windows.Forms.NumericUpDown();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.AddrLo = new System.Windows.Forms.NumericUpDown();
            this.SearchDev = new Infragistics.Win.Misc.UltraButton();
            this.ResetBtn = new Infragistics.Win.Misc.UltraButton();
            this.StopBitCombo = new System.Windows.Forms.ComboBox();
            this.StopBitLbl = new System.Windows.Forms.Label();
            this.ParityCombo = new System.Windows.Forms.ComboBox();
            this.ParityLbl = new System.Windows.Forms.Label();
            this.BaudCombo = new System.Windows.Forms.ComboBox();
            this.BaudLbl = new System.Windows.Forms.Label();
            this.EL4019Tab = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.Param40XXtab = new System.Windows.Forms.TabControl();
            this.ConnectTab = new System.Windows.Forms.TabPage();
            this.RESETdev = new Infragistics.Win.Misc.UltraButton();
            this.BLINKdev = new Infragistics.Win.Misc.UltraButton();
            this.TEXTWrBtn = new Infragistics.Win.Misc.UltraButton();
            this.label22 = new System.Windows.Forms.Label();
            this.TEXTEdit = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.label20 = new System.Windows.Forms.Label();
            this.ModelEdit = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.label21 = new System.Windows.Forms.Label();
            this.VarEdit = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.RdIdentify4019btn = new Infragistics.Win.Misc.UltraButton();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.InitDevLbl = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.Protocoltype = new System.Windows.Forms.ComboBox();
            this.WrExBtn = new Infragistics.Win.Misc.UltraButton();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.ParityDevCombo = new System.Windows.Forms.ComboBox();
            this.BoudCombo = new System.Windows.Forms.ComboBox();
            this.Addressedit = new System.Windows.Forms.NumericUpDown();
            this.label8 = new System.Windows.Forms.Label();
            this.SerialEdit = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.label6 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.VerHardEdit = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.VerSoftEdit = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.TypeEdit = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.pictureBox = new System.Windows.Forms.PictureBox();
            this.Date = new System.Windows.Forms.DateTimePicker();
            this.IdentGrid = new C1.Win.C1FlexGrid.C1FlexGrid();
            this.ValuesTab = new System.Windows.Forms.TabPage();
            this.GridsTabs = new Infragistics.Win.UltraWinTabControl.UltraTabStripControl();
            this.ultraTabSharedControlsPage2 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.TreeXXPnl = new C1.Win.C1FlexGrid.C1FlexGrid();
            this.label13 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.OprPeriodDev = new C1.Win.C1Input.C1NumericEdit();
            this.CalTextEdit = new System.Windows.Forms.TextBox();
            this.RESTORE_CLB = new Infragistics.Win.Misc.UltraButton();
            this.DEFAULT_SET = new Infragistics.Win.Misc.UltraButton();
            this.VERIFY_CLB = new Infragistics.Win.Misc.UltraButton();
            this.ReFreshGridBtn = new Infragistics.Win.Misc.UltraButton();
            this.ExchangeBtn = new Infragistics.Win.Misc.UltraButton();
            this.WrParamBtn = new Infragistics.Win.Misc.UltraButton();
            this.GraphTab = new System.Windows.Forms.TabPage();
            this.GraphGrid = new C1.Win.C1FlexGrid.C1FlexGrid();
            this.uniChart = new C1.Win.C1Chart.C1Chart();
            this.OTKpage = new System.Windows.Forms.TabPage();
            this.OTKgrid = new C1.Win.C1FlexGrid.C1FlexGrid();
            this.RdHiden4019btn = new Infragistics.Win.Misc.UltraButton();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.label18 = new System.Windows.Forms.Label();
            this.ModelEditOTK = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.label19 = new System.Windows.Forms.Label();
            this.VarEditOTK = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.SNEdit = new C1.Win.C1Input.C1NumericEdit();
            this.OTKWrite = new Infragistics.Win.Misc.UltraButton();
            this.label15 = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.DateEdit = new System.Windows.Forms.DateTimePicker();
            this.AdjusterPage = new System.Windows.Forms.TabPage();
            this.AdjusteRgrid = new C1.Win.C1FlexGrid.C1FlexGrid();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.InitText = new System.Windows.Forms.TextBox();
            this.INIT_Btn = new Infragistics.Win.Misc.UltraButton();
            this.label17 = new System.Windows.Forms.Label();
            this.SaveClbText = new System.Windows.Forms.TextBox();
            this.SaveCLBBtn = new Infragistics.Win.Misc.UltraButton();
            this.label16 = new System.Windows.Forms.Label();
            this.SetTimePage = new System.Windows.Forms.TabPage();
            this.label26 = new System.Windows.Forms.Label();
            this.TimeDLbl = new System.Windows.Forms.Label();
            this.label24 = new System.Windows.Forms.Label();
            this.TimeDevLbl = new System.Windows.Forms.Label();
            this.label23 = new System.Windows.Forms.Label();
            this.TimeLbl = new System.Windows.Forms.Label();
            this.TimeSyncBtn = new Infragistics.Win.Misc.UltraButton();
            this.TreePanel = new System.Windows.Forms.Panel();
            this.Tree = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar();
            this.TreeimageList = new System.Windows.Forms.ImageList(this.components);
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.ParamPnl = new System.Windows.Forms.Panel();
            this.SettingsPnl = new System.Windows.Forms.Panel();
            this.GeneralTabs = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.splitter2 = new System.Windows.Forms.Splitter();
            this.LogPnl = new System.Windows.Forms.Panel();
            this.LogList = new System.Windows.Forms.ListBox();
            this.uToolbars = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._Form1_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._Form1_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._Form1_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._Form1_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.statusBar = new System.Windows.Forms.StatusBar();
            this.versionPnl = new System.Windows.Forms.StatusBarPanel();
            this.Ucount = new System.Windows.Forms.StatusBarPanel();
            this.ProtocolPnl = new System.Windows.Forms.StatusBarPanel();
            this.prBlink = new System.Windows.Forms.StatusBarPanel();
            this.timer500 = new System.Windows.Forms.Timer(this.components);
            this.ultraToolTipManager1 = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
            this.TimerGrid = new System.Windows.Forms.Timer(this.components);
            this.SaveFileDialog = new System.Windows.Forms.SaveFileDialog();
            c1XLBook1 = new C1.C1Excel.C1XLBook();
            this.PensColorList = new System.Windows.Forms.ImageList(this.components);
            this.OpenFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.TimeTimer = new System.Windows.Forms.Timer(this.components);
            this.COMsettingsTab.SuspendLayout();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.AddrHi)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AddrLo)).BeginInit();
            this.EL4019Tab.SuspendLayout();
            this.Param40XXtab.SuspendLayout();
            this.ConnectTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TEXTEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ModelEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VarEdit)).BeginInit();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Addressedit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SerialEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VerHardEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VerSoftEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IdentGrid)).BeginInit();
            this.ValuesTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GridsTabs)).BeginInit();
            this.GridsTabs.SuspendLayout();
            this.ultraTabSharedControlsPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TreeXXPnl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OprPeriodDev)).BeginInit();
            this.GraphTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GraphGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uniChart)).BeginInit();
            this.OTKpage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.OTKgrid)).BeginInit();
            this.groupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ModelEditOTK)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VarEditOTK)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SNEdit)).BeginInit();
            this.AdjusterPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.AdjusteRgrid)).BeginInit();
            this.groupBox4.SuspendLayout();
            this.SetTimePage.SuspendLayout();
            this.TreePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Tree)).BeginInit();
            this.ParamPnl.SuspendLayout();
            this.SettingsPnl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralTabs)).BeginInit();
            this.GeneralTabs.SuspendLayout();
            this.LogPnl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uToolbars)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.versionPnl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Ucount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProtocolPnl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.prBlink)).BeginInit();
            this.SuspendLayout();
			// 
			// COMsettingsTab
			// 
			this.COMsettingsTab.Controls.Add(this.groupBox1);
			this.COMsettingsTab.Controls.Add(this.ResetBtn);
			this.COMsettingsTab.Controls.Add(this.StopBitCombo);
			this.COMsettingsTab.Controls.Add(this.StopBitLbl);
			this.COMsettingsTab.Controls.Add(this.ParityCombo);
			this.COMsettingsTab.Controls.Add(this.ParityLbl);
			this.COMsettingsTab.Controls.Add(this.BaudCombo);
			this.COMsettingsTab.Controls.Add(this.BaudLbl);
			this.COMsettingsTab.Location = new System.Drawing.Point(-10000, -10000);
			this.COMsettingsTab.Name = "COMsettingsTab";
			this.COMsettingsTab.Size = new System.Drawing.Size(787, 474);
			// 
			// groupBox1
			// 
			this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.groupBox1.BackColor = System.Drawing.Color.Transparent;
			this.groupBox1.Controls.Add(this.SearchList);
			this.groupBox1.Controls.Add(this.AddrHi);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Controls.Add(this.label1);
			this.groupBox1.Controls.Add(this.AddrLo);
			this.groupBox1.Controls.Add(this.SearchDev);
			this.groupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.groupBox1.Location = new System.Drawing.Point(0, 152);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(782, 314);
			this.groupBox1.TabIndex = 15;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Поиск приборов";
			// 
			// SearchList
			// 
			this.SearchList.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.SearchList.Location = new System.Drawing.Point(8, 56);
			this.SearchList.Name = "SearchList";
			this.SearchList.Size = new System.Drawing.Size(766, 212);
			this.SearchList.TabIndex = 21;
			// 
			// AddrHi
			// 
			this.AddrHi.Location = new System.Drawing.Point(208, 24);
			this.AddrHi.Maximum = new System.Decimal(new int[] {
															   247,
															   0,
															   0,
															   0});
			this.AddrHi.Minimum = new System.Decimal(new int[] {
															   1,
															   0,
															   0,
															   0});
			this.AddrHi.Name = "AddrHi";
			this.AddrHi.Size = new System.Drawing.Size(56, 20);
			this.AddrHi.TabIndex = 20;
			this.AddrHi.Value = new System.Decimal(new int[] {
															 2,
															 0,
															 0,
															 0});
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(168, 24);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(40, 23);
			this.label2.TabIndex = 19;
			this.label2.Text = "до";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 24);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(100, 23);
			this.label1.TabIndex = 18;
			this.label1.Text = "По адресам: от";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// AddrLo
			// 
			this.AddrLo.Location = new System.Drawing.Point(112, 24);
			this.AddrLo.Maximum = new System.Decimal(new int[] {
															   246,
															   0,
															   0,
															   0});
			this.AddrLo.Minimum = new System.Decimal(new int[] {
															   1,
															   0,
															   0,
															   0});
			this.AddrLo.Name = "AddrLo";
			this.AddrLo.Size = new System.Drawing.Size(56, 20);
			this.AddrLo.TabIndex = 17;
			this.AddrLo.Value = new System.Decimal(new int[] {
															 1,
															 0,
															 0,
															 0});
			// 
			// SearchDev
			// 
			this.SearchDev.Location = new System.Drawing.Point(272, 24);
			this.SearchDev.Name = "SearchDev";
			this.SearchDev.Size = new System.Drawing.Size(168, 23);
			this.SearchDev.TabIndex = 16;
			this.SearchDev.Text = "Начать поиск";
			this.SearchDev.Click += new System.EventHandler(this.SearchDev_Click);
			// 
			// ResetBtn
			// 
			this.ResetBtn.Location = new System.Drawing.Point(32, 112);
			this.ResetBtn.Name = "ResetBtn";
			this.ResetBtn.Size = new System.Drawing.Size(224, 24);
			this.ResetBtn.TabIndex = 14;
			this.ResetBtn.Text = "Значения по умолчанию";
			this.ResetBtn.Click += new System.EventHandler(this.ResetBtn_Click);
			// 
			// StopBitCombo
			// 
			this.StopBitCombo.ItemHeight = 13;
			this.StopBitCombo.Items.AddRange(new object[] {
															  "1",
															  "1.5",
															  "2"});
			this.StopBitCombo.Location = new System.Drawing.Point(136, 80);
			this.StopBitCombo.Name = "StopBitCombo";
			this.StopBitCombo.Size = new System.Drawing.Size(121, 21);
			this.StopBitCombo.TabIndex = 12;
			this.StopBitCombo.Text = "comboBox2";
			this.StopBitCombo.SelectedIndexChanged += new System.EventHandler(this.StopBitCombo_SelectedIndexChanged);
			// 
			// StopBitLbl
			// 
			this.StopBitLbl.BackColor = System.Drawing.Color.Transparent;
			this.StopBitLbl.Location = new System.Drawing.Point(16, 80);
			this.StopBitLbl.Name = "StopBitLbl";
			this.StopBitLbl.Size = new System.Drawing.Size(112, 23);
			this.StopBitLbl.TabIndex = 11;
			this.StopBitLbl.Text = "Кол-во стоп бит";
			this.StopBitLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ParityCombo
			// 
			this.ParityCombo.ItemHeight = 13;
			this.ParityCombo.Items.AddRange(new object[] {
															 "нет",
															 "нечетный",
															 "четный"});
			this.ParityCombo.Location = new System.Drawing.Point(136, 48);
			this.ParityCombo.Name = "ParityCombo";
			this.ParityCombo.Size = new System.Drawing.Size(121, 21);
			this.ParityCombo.TabIndex = 10;
			this.ParityCombo.Text = "comboBox2";
			this.ParityCombo.SelectedIndexChanged += new System.EventHandler(this.ParityCombo_SelectedIndexChanged);
			// 
			// ParityLbl
			// 
			this.ParityLbl.BackColor = System.Drawing.Color.Transparent;
			this.ParityLbl.Location = new System.Drawing.Point(16, 48);
			this.ParityLbl.Name = "ParityLbl";
			this.ParityLbl.Size = new System.Drawing.Size(112, 23);
			this.ParityLbl.TabIndex = 9;
			this.ParityLbl.Text = "Паритет";
			this.ParityLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// BaudCombo
			// 
			this.BaudCombo.ItemHeight = 13;
			this.BaudCombo.Items.AddRange(new object[] {
														  "1200",
														  "2400",
														  "4800",
														  "9600",
														  "19200",
														  "38400",
														  "57600",
														  "115200"});
			this.BaudCombo.Location = new System.Drawing.Point(136, 16);
			this.BaudCombo.Name = "BaudCombo";
			this.BaudCombo.Size = new System.Drawing.Size(121, 21);
			this.BaudCombo.TabIndex = 8;
			this.BaudCombo.Text = "comboBox1";
			this.BaudCombo.SelectedIndexChanged += new System.EventHandler(this.BaudCombo_SelectedIndexChanged);
			// 
			// BaudLbl
			// 
			this.BaudLbl.BackColor = System.Drawing.Color.Transparent;
			this.BaudLbl.Location = new System.Drawing.Point(16, 16);
			this.BaudLbl.Name = "BaudLbl";
			this.BaudLbl.Size = new System.Drawing.Size(112, 23);
			this.BaudLbl.TabIndex = 7;
			this.BaudLbl.Text = "Скорость обмена";
			this.BaudLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// EL4019Tab
			// 
			this.EL4019Tab.Controls.Add(this.Param40XXtab);
			this.EL4019Tab.Location = new System.Drawing.Point(24, 2);
			this.EL4019Tab.Name = "EL4019Tab";
			this.EL4019Tab.Size = new System.Drawing.Size(787, 474);
			// 
			// Param40XXtab
			// 
			this.Param40XXtab.Controls.Add(this.ConnectTab);
			this.Param40XXtab.Controls.Add(this.ValuesTab);
			this.Param40XXtab.Controls.Add(this.GraphTab);
			this.Param40XXtab.Controls.Add(this.OTKpage);
			this.Param40XXtab.Controls.Add(this.AdjusterPage);
			this.Param40XXtab.Controls.Add(this.SetTimePage);
			this.Param40XXtab.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Param40XXtab.Location = new System.Drawing.Point(0, 0);
			this.Param40XXtab.Name = "Param40XXtab";
			this.Param40XXtab.SelectedIndex = 0;
			this.Param40XXtab.Size = new System.Drawing.Size(787, 474);
			this.Param40XXtab.TabIndex = 0;
			this.Param40XXtab.SelectedIndexChanged += new System.EventHandler(this.Param40XXtab_SelectedIndexChanged);
			// 
			// ConnectTab
			// 
			this.ConnectTab.Controls.Add(this.IdentGrid);
			this.ConnectTab.Controls.Add(this.RESETdev);
			this.ConnectTab.Controls.Add(this.BLINKdev);
			this.ConnectTab.Controls.Add(this.TEXTWrBtn);
			this.ConnectTab.Controls.Add(this.label22);
			this.ConnectTab.Controls.Add(this.TEXTEdit);
			this.ConnectTab.Controls.Add(this.label20);
			this.ConnectTab.Controls.Add(this.ModelEdit);
			this.ConnectTab.Controls.Add(this.label21);
			this.ConnectTab.Controls.Add(this.VarEdit);
			this.ConnectTab.Controls.Add(this.RdIdentify4019btn);
			this.ConnectTab.Controls.Add(this.label8);
			this.ConnectTab.Controls.Add(this.SerialEdit);
			this.ConnectTab.Controls.Add(this.label6);
			this.ConnectTab.Controls.Add(this.label5);
			this.ConnectTab.Controls.Add(this.label4);
			this.ConnectTab.Controls.Add(this.label3);
			this.ConnectTab.Controls.Add(this.VerHardEdit);
			this.ConnectTab.Controls.Add(this.VerSoftEdit);
			this.ConnectTab.Controls.Add(this.TypeEdit);
			this.ConnectTab.Controls.Add(this.pictureBox);
			this.ConnectTab.Controls.Add(this.Date);
			this.ConnectTab.Controls.Add(this.groupBox2);
			this.ConnectTab.Location = new System.Drawing.Point(4, 22);
			this.ConnectTab.Name = "ConnectTab";
			this.ConnectTab.Size = new System.Drawing.Size(779, 448);
			this.ConnectTab.TabIndex = 1;
			this.ConnectTab.Text = "Идентификация";
			this.ConnectTab.UseVisualStyleBackColor = true;
			// 
			// RESETdev
			// 
			this.RESETdev.Location = new System.Drawing.Point(654, 265);
			this.RESETdev.Name = "RESETdev";
			this.RESETdev.Size = new System.Drawing.Size(113, 23);
			this.RESETdev.TabIndex = 55;
			this.RESETdev.Text = "Перезапустить";
			this.RESETdev.Click += new System.EventHandler(this.RESETdev_Click);
			// 
			// BLINKdev
			// 
			this.BLINKdev.Location = new System.Drawing.Point(431, 266);
			this.BLINKdev.Name = "BLINKdev";
			this.BLINKdev.Size = new System.Drawing.Size(110, 23);
			this.BLINKdev.TabIndex = 54;
			this.BLINKdev.Text = "Помигать";
			this.BLINKdev.Click += new System.EventHandler(this.BLINKdev_Click);
			// 
			// TEXTWrBtn
			// 
			this.TEXTWrBtn.Location = new System.Drawing.Point(623, 93);
			this.TEXTWrBtn.Name = "TEXTWrBtn";
			this.TEXTWrBtn.Size = new System.Drawing.Size(144, 23);
			this.TEXTWrBtn.TabIndex = 53;
			this.TEXTWrBtn.Text = "<<Записать";
			this.TEXTWrBtn.Click += new System.EventHandler(this.TEXTWrBtn_Click);
			// 
			// label22
			// 
			this.label22.Location = new System.Drawing.Point(240, 96);
			this.label22.Name = "label22";
			this.label22.Size = new System.Drawing.Size(112, 16);
			this.label22.TabIndex = 52;
			this.label22.Text = "Текст пользователя";
			// 
			// TEXTEdit
			// 
			this.TEXTEdit.AutoSize = true;
			this.TEXTEdit.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.TEXTEdit.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.TEXTEdit.Location = new System.Drawing.Point(356, 93);
			this.TEXTEdit.MaxLength = 16;
			this.TEXTEdit.Name = "TEXTEdit";
			this.TEXTEdit.Size = new System.Drawing.Size(252, 21);
			this.TEXTEdit.TabIndex = 51;
			this.TEXTEdit.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.TEXTEdit.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.TEXTEdit.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TEXTEdit_KeyPress);
			// 
			// label20
			// 
			this.label20.Location = new System.Drawing.Point(356, 51);
			this.label20.Name = "label20";
			this.label20.Size = new System.Drawing.Size(112, 16);
			this.label20.TabIndex = 50;
			this.label20.Text = "Модель ( HEX )";
			// 
			// ModelEdit
			// 
			this.ModelEdit.AutoSize = true;
			this.ModelEdit.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.ModelEdit.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.ModelEdit.Location = new System.Drawing.Point(356, 67);
			this.ModelEdit.MaxLength = 8;
			this.ModelEdit.Name = "ModelEdit";
			this.ModelEdit.ReadOnly = true;
			this.ModelEdit.Size = new System.Drawing.Size(120, 21);
			this.ModelEdit.TabIndex = 49;
			this.ModelEdit.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.ModelEdit.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.ModelEdit.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HEX_KeyPress);
			// 
			// label21
			// 
			this.label21.Location = new System.Drawing.Point(490, 51);
			this.label21.Name = "label21";
			this.label21.Size = new System.Drawing.Size(112, 16);
			this.label21.TabIndex = 48;
			this.label21.Text = "Вариант ( HEX )";
			// 
			// VarEdit
			// 
			this.VarEdit.AutoSize = true;
			this.VarEdit.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.VarEdit.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.VarEdit.Location = new System.Drawing.Point(490, 67);
			this.VarEdit.MaxLength = 8;
			this.VarEdit.Name = "VarEdit";
			this.VarEdit.ReadOnly = true;
			this.VarEdit.Size = new System.Drawing.Size(118, 21);
			this.VarEdit.TabIndex = 47;
			this.VarEdit.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.VarEdit.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.VarEdit.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HEX_KeyPress);
			// 
			// RdIdentify4019btn
			// 
			this.RdIdentify4019btn.Location = new System.Drawing.Point(223, 266);
			this.RdIdentify4019btn.Name = "RdIdentify4019btn";
			this.RdIdentify4019btn.Size = new System.Drawing.Size(113, 23);
			this.RdIdentify4019btn.TabIndex = 46;
			this.RdIdentify4019btn.Text = "Обновить";
			this.RdIdentify4019btn.Click += new System.EventHandler(this.RdIdentifybtn_Click);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.InitDevLbl);
			this.groupBox2.Controls.Add(this.label11);
			this.groupBox2.Controls.Add(this.Protocoltype);
			this.groupBox2.Controls.Add(this.WrExBtn);
			this.groupBox2.Controls.Add(this.label10);
			this.groupBox2.Controls.Add(this.label9);
			this.groupBox2.Controls.Add(this.label7);
			this.groupBox2.Controls.Add(this.ParityDevCombo);
			this.groupBox2.Controls.Add(this.BoudCombo);
			this.groupBox2.Controls.Add(this.Addressedit);
			this.groupBox2.Location = new System.Drawing.Point(223, 122);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(544, 130);
			this.groupBox2.TabIndex = 45;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Параметры обмена";
			// 
			// InitDevLbl
			// 
			this.InitDevLbl.BackColor = System.Drawing.Color.Red;
			this.InitDevLbl.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.InitDevLbl.ForeColor = System.Drawing.Color.White;
			this.InitDevLbl.Location = new System.Drawing.Point(11, 17);
			this.InitDevLbl.Name = "InitDevLbl";
			this.InitDevLbl.Size = new System.Drawing.Size(218, 22);
			this.InitDevLbl.TabIndex = 56;
			this.InitDevLbl.Text = "Включен режим INIT";
			this.InitDevLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.InitDevLbl.Visible = false;
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(353, 47);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(120, 16);
			this.label11.TabIndex = 41;
			this.label11.Text = "Тип протокола";
			// 
			// Protocoltype
			// 
			this.Protocoltype.ItemHeight = 13;
			this.Protocoltype.Items.AddRange(new object[] {
															  "Modbus RTU",
															  "Zalvorio ASCII"});
			this.Protocoltype.Location = new System.Drawing.Point(353, 63);
			this.Protocoltype.Name = "Protocoltype";
			this.Protocoltype.Size = new System.Drawing.Size(121, 21);
			this.Protocoltype.TabIndex = 40;
			this.Protocoltype.Text = "Modbus RTU";
			// 
			// WrExBtn
			// 
			this.WrExBtn.Location = new System.Drawing.Point(9, 95);
			this.WrExBtn.Name = "WrExBtn";
			this.WrExBtn.Size = new System.Drawing.Size(208, 23);
			this.WrExBtn.TabIndex = 39;
			this.WrExBtn.Text = "Записать параметры обмена";
			this.WrExBtn.Click += new System.EventHandler(this.WrExBtn_Click);
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(225, 47);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(112, 16);
			this.label10.TabIndex = 38;
			this.label10.Text = "Паритет";
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(145, 47);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(72, 16);
			this.label9.TabIndex = 37;
			this.label9.Text = "Адрес";
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(9, 47);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(120, 16);
			this.label7.TabIndex = 36;
			this.label7.Text = "Скорость обмена";
			// 
			// ParityDevCombo
			// 
			this.ParityDevCombo.ItemHeight = 13;
			this.ParityDevCombo.Items.AddRange(new object[] {
																"нет",
																"нечетный",
																"четный"});
			this.ParityDevCombo.Location = new System.Drawing.Point(225, 63);
			this.ParityDevCombo.Name = "ParityDevCombo";
			this.ParityDevCombo.Size = new System.Drawing.Size(121, 21);
			this.ParityDevCombo.TabIndex = 35;
			// 
			// BoudCombo
			// 
			this.BoudCombo.ItemHeight = 13;
			this.BoudCombo.Items.AddRange(new object[] {
														   "300",
														   "600",
														   "1200",
														   "2400",
														   "4800",
														   "9600",
														   "19200",
														   "38400",
														   "57600",
														   "115200"});
			this.BoudCombo.Location = new System.Drawing.Point(9, 63);
			this.BoudCombo.Name = "BoudCombo";
			this.BoudCombo.Size = new System.Drawing.Size(121, 21);
			this.BoudCombo.TabIndex = 34;
			// 
			// Addressedit
			// 
			this.Addressedit.Location = new System.Drawing.Point(145, 63);
			this.Addressedit.Maximum = new System.Decimal(new int[] {
																	247,
																	0,
																	0,
																	0});
			this.Addressedit.Name = "Addressedit";
			this.Addressedit.Size = new System.Drawing.Size(72, 20);
			this.Addressedit.TabIndex = 32;
			this.Addressedit.Value = new System.Decimal(new int[] {
																 1,
																 0,
																 0,
																 0});
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(356, 8);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(112, 16);
			this.label8.TabIndex = 44;
			this.label8.Text = "Серийный номер";
			// 
			// SerialEdit
			// 
			this.SerialEdit.AutoSize = true;
			this.SerialEdit.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.SerialEdit.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.SerialEdit.Location = new System.Drawing.Point(356, 24);
			this.SerialEdit.MaxLength = 10;
			this.SerialEdit.Name = "SerialEdit";
			this.SerialEdit.ReadOnly = true;
			this.SerialEdit.Size = new System.Drawing.Size(120, 21);
			this.SerialEdit.TabIndex = 42;
			this.SerialEdit.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.SerialEdit.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(620, 48);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(147, 19);
			this.label6.TabIndex = 41;
			this.label6.Text = "Дата выпуска";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(623, 8);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(120, 16);
			this.label5.TabIndex = 40;
			this.label5.Text = "Версия плат";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(490, 8);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(112, 16);
			this.label4.TabIndex = 39;
			this.label4.Text = "Версия ПО";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(224, 8);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(112, 16);
			this.label3.TabIndex = 38;
			this.label3.Text = "Тип";
			// 
			// VerHardEdit
			// 
			this.VerHardEdit.AutoSize = true;
			this.VerHardEdit.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.VerHardEdit.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.VerHardEdit.Location = new System.Drawing.Point(623, 24);
			this.VerHardEdit.MaxLength = 10;
			this.VerHardEdit.Name = "VerHardEdit";
			this.VerHardEdit.ReadOnly = true;
			this.VerHardEdit.Size = new System.Drawing.Size(144, 21);
			this.VerHardEdit.TabIndex = 37;
			this.VerHardEdit.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.VerHardEdit.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			// 
			// VerSoftEdit
			// 
			this.VerSoftEdit.AutoSize = true;
			this.VerSoftEdit.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.VerSoftEdit.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.VerSoftEdit.Location = new System.Drawing.Point(490, 24);
			this.VerSoftEdit.MaxLength = 10;
			this.VerSoftEdit.Name = "VerSoftEdit";
			this.VerSoftEdit.ReadOnly = true;
			this.VerSoftEdit.Size = new System.Drawing.Size(118, 21);
			this.VerSoftEdit.TabIndex = 36;
			this.VerSoftEdit.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.VerSoftEdit.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			// 
			// TypeEdit
			// 
			this.TypeEdit.AutoSize = true;
			this.TypeEdit.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.TypeEdit.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.TypeEdit.Location = new System.Drawing.Point(224, 24);
			this.TypeEdit.MaxLength = 10;
			this.TypeEdit.Name = "TypeEdit";
			this.TypeEdit.ReadOnly = true;
			this.TypeEdit.Size = new System.Drawing.Size(118, 21);
			this.TypeEdit.TabIndex = 35;
			this.TypeEdit.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.TypeEdit.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			// 
			// pictureBox
			// 
			this.pictureBox.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox.Image")));
			this.pictureBox.Location = new System.Drawing.Point(8, 8);
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.Size = new System.Drawing.Size(192, 280);
			this.pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.pictureBox.TabIndex = 7;
			this.pictureBox.TabStop = false;
			// 
			// Date
			// 
			this.Date.CustomFormat = "dd.MM.yy";
			this.Date.Enabled = false;
			this.Date.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.Date.Location = new System.Drawing.Point(623, 67);
			this.Date.Name = "Date";
			this.Date.Size = new System.Drawing.Size(144, 20);
			this.Date.TabIndex = 6;
			// 
			// IdentGrid
			// 
			this.IdentGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None;
			this.IdentGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free;
			this.IdentGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None;
			this.IdentGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.IdentGrid.BackColor = System.Drawing.Color.WhiteSmoke;
			this.IdentGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D;
			this.IdentGrid.ColumnInfo = resources.GetString("IdentGrid.ColumnInfo");
			this.IdentGrid.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw;
			this.IdentGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy;
			this.IdentGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None;
			this.IdentGrid.Location = new System.Drawing.Point(206, 8);
			this.IdentGrid.Name = "IdentGrid";
			this.IdentGrid.Rows.Count = 10;
			this.IdentGrid.Rows.DefaultSize = 19;
			this.IdentGrid.Rows.MinSize = 18;
			this.IdentGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row;
			this.IdentGrid.ShowCellLabels = true;
			this.IdentGrid.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None;
			this.IdentGrid.Size = new System.Drawing.Size(567, 437);
			this.IdentGrid.StyleInfo = resources.GetString("IdentGrid.StyleInfo");
			this.IdentGrid.TabIndex = 56;
			this.IdentGrid.Tree.Style = ((C1.Win.C1FlexGrid.TreeStyleFlags)(((C1.Win.C1FlexGrid.TreeStyleFlags.Symbols | C1.Win.C1FlexGrid.TreeStyleFlags.Lines) 
				| C1.Win.C1FlexGrid.TreeStyleFlags.Leaf)));
			this.IdentGrid.Visible = false;
			this.IdentGrid.BeforeEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.TreeXXPnl_BeforeEdit);
			this.IdentGrid.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TreeXXPnl_KeyPress);
			this.IdentGrid.AfterEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.TreeXXPnl_AfterEdit);
			// 
			// ValuesTab
			// 
			this.ValuesTab.Controls.Add(this.GridsTabs);
			this.ValuesTab.Controls.Add(this.label13);
			this.ValuesTab.Controls.Add(this.label12);
			this.ValuesTab.Controls.Add(this.OprPeriodDev);
			this.ValuesTab.Controls.Add(this.CalTextEdit);
			this.ValuesTab.Controls.Add(this.RESTORE_CLB);
			this.ValuesTab.Controls.Add(this.DEFAULT_SET);
			this.ValuesTab.Controls.Add(this.VERIFY_CLB);
			this.ValuesTab.Controls.Add(this.ReFreshGridBtn);
			this.ValuesTab.Controls.Add(this.ExchangeBtn);
			this.ValuesTab.Controls.Add(this.WrParamBtn);
			this.ValuesTab.Location = new System.Drawing.Point(4, 22);
			this.ValuesTab.Name = "ValuesTab";
			this.ValuesTab.Size = new System.Drawing.Size(779, 448);
			this.ValuesTab.TabIndex = 0;
			this.ValuesTab.Text = "Параметры устройства";
			this.ValuesTab.UseVisualStyleBackColor = true;
			// 
			// GridsTabs
			// 
			this.GridsTabs.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.GridsTabs.Controls.Add(this.ultraTabSharedControlsPage2);
			this.GridsTabs.Location = new System.Drawing.Point(8, 38);
			this.GridsTabs.Name = "GridsTabs";
			appearance29.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(192)), ((System.Byte)(128)));
			this.GridsTabs.SelectedTabAppearance = appearance29;
			this.GridsTabs.SharedControls.AddRange(new System.Windows.Forms.Control[] {
																						  this.TreeXXPnl});
			this.GridsTabs.SharedControlsPage = this.ultraTabSharedControlsPage2;
			this.GridsTabs.Size = new System.Drawing.Size(765, 377);
			this.GridsTabs.TabIndex = 61;
			ultraTab5.Text = "tab2";
			ultraTab6.Text = "tab3";
			ultraTab7.Text = "tab1";
			this.GridsTabs.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
																								ultraTab5,
																								ultraTab6,
																								ultraTab7});
			this.GridsTabs.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.VisualStudio2005;
			this.GridsTabs.SelectedTabChanged += new Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventHandler(this.GridsTabs_SelectedTabChanged);
			// 
			// ultraTabSharedControlsPage2
			// 
			this.ultraTabSharedControlsPage2.Controls.Add(this.TreeXXPnl);
			this.ultraTabSharedControlsPage2.Location = new System.Drawing.Point(2, 24);
			this.ultraTabSharedControlsPage2.Name = "ultraTabSharedControlsPage2";
			this.ultraTabSharedControlsPage2.Size = new System.Drawing.Size(761, 351);
			// 
			// TreeXXPnl
			// 
			this.TreeXXPnl.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None;
			this.TreeXXPnl.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free;
			this.TreeXXPnl.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None;
			this.TreeXXPnl.BackColor = System.Drawing.Color.WhiteSmoke;
			this.TreeXXPnl.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D;
			this.TreeXXPnl.ColumnInfo = resources.GetString("TreeXXPnl.ColumnInfo");
			this.TreeXXPnl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.TreeXXPnl.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw;
			this.TreeXXPnl.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy;
			this.TreeXXPnl.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None;
			this.TreeXXPnl.Location = new System.Drawing.Point(0, 0);
			this.TreeXXPnl.Name = "TreeXXPnl";
			this.TreeXXPnl.Rows.Count = 10;
			this.TreeXXPnl.Rows.DefaultSize = 19;
			this.TreeXXPnl.Rows.MinSize = 18;
			this.TreeXXPnl.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row;
			this.TreeXXPnl.ShowCellLabels = true;
			this.TreeXXPnl.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None;
			this.TreeXXPnl.Size = new System.Drawing.Size(761, 351);
			this.TreeXXPnl.StyleInfo = resources.GetString("TreeXXPnl.StyleInfo");
			this.TreeXXPnl.TabIndex = 53;
			this.TreeXXPnl.Tree.Style = ((C1.Win.C1FlexGrid.TreeStyleFlags)(((C1.Win.C1FlexGrid.TreeStyleFlags.Symbols | C1.Win.C1FlexGrid.TreeStyleFlags.Lines) 
				| C1.Win.C1FlexGrid.TreeStyleFlags.Leaf)));
			this.TreeXXPnl.BeforeEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.TreeXXPnl_BeforeEdit);
			this.TreeXXPnl.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TreeXXPnl_KeyPress);
			this.TreeXXPnl.AfterEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.TreeXXPnl_AfterEdit);
			// 
			// label13
			// 
			this.label13.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.label13.AutoSize = true;
			this.label13.Location = new System.Drawing.Point(615, 11);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(28, 13);
			this.label13.TabIndex = 60;
			this.label13.Text = "сек.";
			// 
			// label12
			// 
			this.label12.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.label12.AutoSize = true;
			this.label12.Location = new System.Drawing.Point(428, 11);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(84, 13);
			this.label12.TabIndex = 59;
			this.label12.Text = "Период опроса";
			// 
			// OprPeriodDev
			// 
			this.OprPeriodDev.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.OprPeriodDev.DataType = typeof(double);
			this.OprPeriodDev.ErrorInfo.ErrorMessage = "Выход значения за границы диапазона.";
			this.OprPeriodDev.ErrorInfo.ErrorMessageCaption = "Внимание!";
			this.OprPeriodDev.Location = new System.Drawing.Point(527, 8);
			this.OprPeriodDev.MaxLength = 8;
			this.OprPeriodDev.Name = "OprPeriodDev";
			this.OprPeriodDev.Size = new System.Drawing.Size(82, 20);
			this.OprPeriodDev.TabIndex = 58;
			this.OprPeriodDev.Tag = null;
			this.OprPeriodDev.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.None;
			// 
			// CalTextEdit
			// 
			this.CalTextEdit.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.CalTextEdit.Enabled = false;
			this.CalTextEdit.Location = new System.Drawing.Point(386, 421);
			this.CalTextEdit.Name = "CalTextEdit";
			this.CalTextEdit.Size = new System.Drawing.Size(387, 20);
			this.CalTextEdit.TabIndex = 57;
			// 
			// RESTORE_CLB
			// 
			this.RESTORE_CLB.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.RESTORE_CLB.Location = new System.Drawing.Point(8, 421);
			this.RESTORE_CLB.Name = "RESTORE_CLB";
			this.RESTORE_CLB.Size = new System.Drawing.Size(120, 24);
			this.RESTORE_CLB.TabIndex = 56;
			this.RESTORE_CLB.Text = "RESTORE_CLB";
			this.RESTORE_CLB.Click += new System.EventHandler(this.RESTORE_CLBbtn_Click);
			// 
			// DEFAULT_SET
			// 
			this.DEFAULT_SET.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.DEFAULT_SET.Location = new System.Drawing.Point(260, 421);
			this.DEFAULT_SET.Name = "DEFAULT_SET";
			this.DEFAULT_SET.Size = new System.Drawing.Size(120, 24);
			this.DEFAULT_SET.TabIndex = 55;
			this.DEFAULT_SET.Text = "DEFAULT_SET";
			this.DEFAULT_SET.Click += new System.EventHandler(this.DEFAULT_SETbtn_Click);
			// 
			// VERIFY_CLB
			// 
			this.VERIFY_CLB.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.VERIFY_CLB.Location = new System.Drawing.Point(134, 421);
			this.VERIFY_CLB.Name = "VERIFY_CLB";
			this.VERIFY_CLB.Size = new System.Drawing.Size(120, 24);
			this.VERIFY_CLB.TabIndex = 54;
			this.VERIFY_CLB.Text = "VERIFY_CLB";
			this.VERIFY_CLB.Click += new System.EventHandler(this.VERIFY_CLBbtn_Click);
			// 
			// ReFreshGridBtn
			// 
			this.ReFreshGridBtn.Location = new System.Drawing.Point(8, 8);
			this.ReFreshGridBtn.Name = "ReFreshGridBtn";
			this.ReFreshGridBtn.Size = new System.Drawing.Size(120, 24);
			this.ReFreshGridBtn.TabIndex = 52;
			this.ReFreshGridBtn.Text = "Обновить таблицу";
			this.ReFreshGridBtn.Click += new System.EventHandler(this.ReFreshGridBtn_Click);
			// 
			// ExchangeBtn
			// 
			this.ExchangeBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			appearance30.Image = resources.GetObject("appearance2.Image");
			this.ExchangeBtn.Appearance = appearance30;
			appearance2.Image = resources.GetObject("appearance3.Image");
			appearance3.Image = resources.GetObject("appearance4.Image");
			this.ExchangeBtn.Appearances.Add(appearance2);
			this.ExchangeBtn.Appearances.Add(appearance3);
			this.ExchangeBtn.Location = new System.Drawing.Point(654, 8);
			this.ExchangeBtn.Name = "ExchangeBtn";
			this.ExchangeBtn.Size = new System.Drawing.Size(120, 24);
			this.ExchangeBtn.TabIndex = 48;
			this.ExchangeBtn.Text = "Обмен";
			this.ExchangeBtn.Click += new System.EventHandler(this.ExchangeDevBtn_Click);
			// 
			// WrParamBtn
			// 
			this.WrParamBtn.Location = new System.Drawing.Point(134, 8);
			this.WrParamBtn.Name = "WrParamBtn";
			this.WrParamBtn.Size = new System.Drawing.Size(231, 24);
			this.WrParamBtn.TabIndex = 47;
			this.WrParamBtn.Text = "Записать все параметры в прибор";
			this.WrParamBtn.Click += new System.EventHandler(this.WrParamBtn_Click);
			// 
			// GraphTab
			// 
			this.GraphTab.Controls.Add(this.GraphGrid);
			this.GraphTab.Controls.Add(this.uniChart);
			this.GraphTab.Location = new System.Drawing.Point(4, 22);
			this.GraphTab.Name = "GraphTab";
			this.GraphTab.Size = new System.Drawing.Size(779, 448);
			this.GraphTab.TabIndex = 2;
			this.GraphTab.Text = "График";
			this.GraphTab.UseVisualStyleBackColor = true;
			// 
			// GraphGrid
			// 
			this.GraphGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None;
			this.GraphGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None;
			this.GraphGrid.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.GraphGrid.BackColor = System.Drawing.Color.WhiteSmoke;
			this.GraphGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None;
			this.GraphGrid.ColumnInfo = resources.GetString("GraphGrid.ColumnInfo");
			this.GraphGrid.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw;
			this.GraphGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None;
			this.GraphGrid.Location = new System.Drawing.Point(3, 3);
			this.GraphGrid.Name = "GraphGrid";
			this.GraphGrid.Rows.Count = 4;
			this.GraphGrid.Rows.DefaultSize = 19;
			this.GraphGrid.Rows.MinSize = 18;
			this.GraphGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell;
			this.GraphGrid.ShowCellLabels = true;
			this.GraphGrid.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None;
			this.GraphGrid.Size = new System.Drawing.Size(770, 97);
			this.GraphGrid.StyleInfo = resources.GetString("GraphGrid.StyleInfo");
			this.GraphGrid.TabIndex = 54;
			this.GraphGrid.AfterEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.GraphGrid_AfterEdit);
			// 
			// uniChart
			// 
			this.uniChart.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.uniChart.BackColor = System.Drawing.SystemColors.ControlLight;
			this.uniChart.Cursor = System.Windows.Forms.Cursors.Arrow;
			this.uniChart.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.uniChart.ForeColor = System.Drawing.SystemColors.ActiveCaption;
			this.uniChart.Interaction.Enabled = true;
			this.uniChart.Location = new System.Drawing.Point(3, 106);
			this.uniChart.Name = "uniChart";
			this.uniChart.PropBag = resources.GetString("uniChart.PropBag");
			this.uniChart.Size = new System.Drawing.Size(773, 339);
			this.uniChart.TabIndex = 0;
			this.uniChart.ToolTip.Enabled = true;
			this.uniChart.MouseMove += new System.Windows.Forms.MouseEventHandler(this.SuperChart_MouseMove);
			// 
			// OTKpage
			// 
			this.OTKpage.Controls.Add(this.RdHiden4019btn);
			this.OTKpage.Controls.Add(this.OTKgrid);
			this.OTKpage.Controls.Add(this.groupBox3);
			this.OTKpage.Location = new System.Drawing.Point(4, 22);
			this.OTKpage.Name = "OTKpage";
			this.OTKpage.Size = new System.Drawing.Size(779, 448);
			this.OTKpage.TabIndex = 3;
			this.OTKpage.Text = "ОТК";
			this.OTKpage.UseVisualStyleBackColor = true;
			// 
			// OTKgrid
			// 
			this.OTKgrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None;
			this.OTKgrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free;
			this.OTKgrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None;
			this.OTKgrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.OTKgrid.BackColor = System.Drawing.Color.WhiteSmoke;
			this.OTKgrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D;
			this.OTKgrid.ColumnInfo = resources.GetString("OTKgrid.ColumnInfo");
			this.OTKgrid.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw;
			this.OTKgrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None;
			this.OTKgrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None;
			this.OTKgrid.Location = new System.Drawing.Point(7, 169);
			this.OTKgrid.Name = "OTKgrid";
			this.OTKgrid.Rows.Count = 10;
			this.OTKgrid.Rows.DefaultSize = 19;
			this.OTKgrid.Rows.MinSize = 18;
			this.OTKgrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row;
			this.OTKgrid.ShowCellLabels = true;
			this.OTKgrid.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None;
			this.OTKgrid.Size = new System.Drawing.Size(765, 276);
			this.OTKgrid.StyleInfo = resources.GetString("OTKgrid.StyleInfo");
			this.OTKgrid.TabIndex = 54;
			this.OTKgrid.Tree.Style = ((C1.Win.C1FlexGrid.TreeStyleFlags)(((C1.Win.C1FlexGrid.TreeStyleFlags.Symbols | C1.Win.C1FlexGrid.TreeStyleFlags.Lines) 
				| C1.Win.C1FlexGrid.TreeStyleFlags.Leaf)));
			this.OTKgrid.BeforeEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.TreeXXPnl_BeforeEdit);
			this.OTKgrid.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TreeXXPnl_KeyPress);
			this.OTKgrid.AfterEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.TreeXXPnl_AfterEdit);
			// 
			// RdHiden4019btn
			// 
			this.RdHiden4019btn.Location = new System.Drawing.Point(24, 352);
			this.RdHiden4019btn.Name = "RdHiden4019btn";
			this.RdHiden4019btn.Size = new System.Drawing.Size(120, 23);
			this.RdHiden4019btn.TabIndex = 51;
			this.RdHiden4019btn.Text = "Обновить";
			this.RdHiden4019btn.Click += new System.EventHandler(this.RdAdjusterReadbtn_Click);
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.label18);
			this.groupBox3.Controls.Add(this.ModelEditOTK);
			this.groupBox3.Controls.Add(this.label19);
			this.groupBox3.Controls.Add(this.VarEditOTK);
			this.groupBox3.Controls.Add(this.SNEdit);
			this.groupBox3.Controls.Add(this.OTKWrite);
			this.groupBox3.Controls.Add(this.label15);
			this.groupBox3.Controls.Add(this.label14);
			this.groupBox3.Controls.Add(this.DateEdit);
			this.groupBox3.Location = new System.Drawing.Point(7, 3);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(544, 160);
			this.groupBox3.TabIndex = 49;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "ОТК";
			// 
			// label18
			// 
			this.label18.Location = new System.Drawing.Point(16, 78);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(112, 16);
			this.label18.TabIndex = 63;
			this.label18.Text = "Модель ( HEX )";
			// 
			// ModelEditOTK
			// 
			this.ModelEditOTK.AutoSize = true;
			this.ModelEditOTK.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.ModelEditOTK.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.ModelEditOTK.Location = new System.Drawing.Point(144, 73);
			this.ModelEditOTK.MaxLength = 8;
			this.ModelEditOTK.Name = "ModelEditOTK";
			this.ModelEditOTK.Size = new System.Drawing.Size(120, 21);
			this.ModelEditOTK.TabIndex = 62;
			this.ModelEditOTK.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.ModelEditOTK.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			// 
			// label19
			// 
			this.label19.Location = new System.Drawing.Point(16, 105);
			this.label19.Name = "label19";
			this.label19.Size = new System.Drawing.Size(112, 16);
			this.label19.TabIndex = 61;
			this.label19.Text = "Вариант ( HEX )";
			// 
			// VarEditOTK
			// 
			this.VarEditOTK.AutoSize = true;
			this.VarEditOTK.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.VarEditOTK.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
			this.VarEditOTK.Location = new System.Drawing.Point(144, 100);
			this.VarEditOTK.MaxLength = 8;
			this.VarEditOTK.Name = "VarEditOTK";
			this.VarEditOTK.Size = new System.Drawing.Size(118, 21);
			this.VarEditOTK.TabIndex = 60;
			this.VarEditOTK.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.VarEditOTK.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			// 
			// SNEdit
			// 
			this.SNEdit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.SNEdit.DataType = typeof(int);
			this.SNEdit.ErrorInfo.ErrorAction = C1.Win.C1Input.ErrorActionEnum.ResetValue;
			this.SNEdit.ErrorInfo.ErrorMessage = "Выход значения за границы диапазона.";
			this.SNEdit.ErrorInfo.ErrorMessageCaption = "Внимание!";
			this.SNEdit.ErrorInfo.ShowErrorMessage = false;
			this.SNEdit.ErrorInfo.ValueOnError = 255;
			this.SNEdit.Location = new System.Drawing.Point(144, 47);
			this.SNEdit.MaxLength = 9;
			this.SNEdit.Name = "SNEdit";
			this.SNEdit.Size = new System.Drawing.Size(152, 20);
			this.SNEdit.TabIndex = 59;
			this.SNEdit.Tag = null;
			this.SNEdit.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.None;
			// 
			// OTKWrite
			// 
			this.OTKWrite.Location = new System.Drawing.Point(8, 131);
			this.OTKWrite.Name = "OTKWrite";
			this.OTKWrite.Size = new System.Drawing.Size(120, 23);
			this.OTKWrite.TabIndex = 47;
			this.OTKWrite.Text = "Записать";
			this.OTKWrite.Click += new System.EventHandler(this.OTKWrite_Click);
			// 
			// label15
			// 
			this.label15.Location = new System.Drawing.Point(16, 50);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(112, 16);
			this.label15.TabIndex = 46;
			this.label15.Text = "Серийный номер";
			// 
			// label14
			// 
			this.label14.Location = new System.Drawing.Point(16, 18);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(112, 16);
			this.label14.TabIndex = 42;
			this.label14.Text = "Дата выпуска";
			// 
			// DateEdit
			// 
			this.DateEdit.CustomFormat = "dd.MM.yy";
			this.DateEdit.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.DateEdit.Location = new System.Drawing.Point(144, 16);
			this.DateEdit.MaxDate = new System.DateTime(2100, 12, 31, 0, 0, 0, 0);
			this.DateEdit.MinDate = new System.DateTime(2008, 1, 1, 0, 0, 0, 0);
			this.DateEdit.Name = "DateEdit";
			this.DateEdit.Size = new System.Drawing.Size(152, 20);
			this.DateEdit.TabIndex = 7;
			// 
			// AdjusterPage
			// 
			this.AdjusterPage.Controls.Add(this.AdjusteRgrid);
			this.AdjusterPage.Controls.Add(this.groupBox4);
			this.AdjusterPage.Location = new System.Drawing.Point(4, 22);
			this.AdjusterPage.Name = "AdjusterPage";
			this.AdjusterPage.Size = new System.Drawing.Size(779, 448);
			this.AdjusterPage.TabIndex = 4;
			this.AdjusterPage.Text = "Наладчик";
			this.AdjusterPage.UseVisualStyleBackColor = true;
			// 
			// AdjusteRgrid
			// 
			this.AdjusteRgrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None;
			this.AdjusteRgrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free;
			this.AdjusteRgrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None;
			this.AdjusteRgrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.AdjusteRgrid.BackColor = System.Drawing.Color.WhiteSmoke;
			this.AdjusteRgrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D;
			this.AdjusteRgrid.ColumnInfo = resources.GetString("AdjusteRgrid.ColumnInfo");
			this.AdjusteRgrid.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw;
			this.AdjusteRgrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None;
			this.AdjusteRgrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None;
			this.AdjusteRgrid.Location = new System.Drawing.Point(3, 147);
			this.AdjusteRgrid.Name = "AdjusteRgrid";
			this.AdjusteRgrid.Rows.Count = 10;
			this.AdjusteRgrid.Rows.DefaultSize = 19;
			this.AdjusteRgrid.Rows.MinSize = 18;
			this.AdjusteRgrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row;
			this.AdjusteRgrid.ShowCellLabels = true;
			this.AdjusteRgrid.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None;
			this.AdjusteRgrid.Size = new System.Drawing.Size(773, 298);
			this.AdjusteRgrid.StyleInfo = resources.GetString("AdjusteRgrid.StyleInfo");
			this.AdjusteRgrid.TabIndex = 56;
			this.AdjusteRgrid.Tree.Style = ((C1.Win.C1FlexGrid.TreeStyleFlags)(((C1.Win.C1FlexGrid.TreeStyleFlags.Symbols | C1.Win.C1FlexGrid.TreeStyleFlags.Lines) 
				| C1.Win.C1FlexGrid.TreeStyleFlags.Leaf)));
			this.AdjusteRgrid.BeforeEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.TreeXXPnl_BeforeEdit);
			this.AdjusteRgrid.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TreeXXPnl_KeyPress);
			this.AdjusteRgrid.AfterEdit += new C1.Win.C1FlexGrid.RowColEventHandler(this.TreeXXPnl_AfterEdit);
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.InitText);
			this.groupBox4.Controls.Add(this.INIT_Btn);
			this.groupBox4.Controls.Add(this.label17);
			this.groupBox4.Controls.Add(this.SaveClbText);
			this.groupBox4.Controls.Add(this.SaveCLBBtn);
			this.groupBox4.Controls.Add(this.label16);
			this.groupBox4.Location = new System.Drawing.Point(3, 3);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(544, 138);
			this.groupBox4.TabIndex = 51;
			this.groupBox4.TabStop = false;
			this.groupBox4.Text = "Наладчик";
			// 
			// InitText
			// 
			this.InitText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.InitText.Location = new System.Drawing.Point(143, 47);
			this.InitText.Name = "InitText";
			this.InitText.Size = new System.Drawing.Size(392, 20);
			this.InitText.TabIndex = 56;
			// 
			// INIT_Btn
			// 
			appearance36.Image = resources.GetObject("appearance5.Image");
			this.INIT_Btn.Appearance = appearance36;
			this.INIT_Btn.Location = new System.Drawing.Point(15, 45);
			this.INIT_Btn.Name = "INIT_Btn";
			this.INIT_Btn.Size = new System.Drawing.Size(120, 24);
			this.INIT_Btn.TabIndex = 55;
			this.INIT_Btn.Text = "INIT_ALL";
			ultraToolTipInfo1.ToolTipText = "Инициализировать все параметры";
			this.ultraToolTipManager1.SetUltraToolTip(this.INIT_Btn, ultraToolTipInfo1);
			this.INIT_Btn.Click += new System.EventHandler(this.Init_Btn_Click);
			// 
			// label17
			// 
			this.label17.Location = new System.Drawing.Point(15, 29);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(352, 16);
			this.label17.TabIndex = 54;
			this.label17.Text = "Инициализировать все параметры:";
			// 
			// SaveClbText
			// 
			this.SaveClbText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.SaveClbText.Location = new System.Drawing.Point(143, 97);
			this.SaveClbText.Name = "SaveClbText";
			this.SaveClbText.Size = new System.Drawing.Size(392, 20);
			this.SaveClbText.TabIndex = 53;
			// 
			// SaveCLBBtn
			// 
			appearance37.Image = resources.GetObject("appearance27.Image");
			this.SaveCLBBtn.Appearance = appearance37;
			this.SaveCLBBtn.Location = new System.Drawing.Point(15, 95);
			this.SaveCLBBtn.Name = "SaveCLBBtn";
			this.SaveCLBBtn.Size = new System.Drawing.Size(120, 24);
			this.SaveCLBBtn.TabIndex = 50;
			this.SaveCLBBtn.Text = "SAVE_CLB";
			ultraToolTipInfo2.ToolTipText = "Создать резервную копию калибровочных коэффициентов";
			this.ultraToolTipManager1.SetUltraToolTip(this.SaveCLBBtn, ultraToolTipInfo2);
			this.SaveCLBBtn.Click += new System.EventHandler(this.SaveCLB_Btn_Click);
			// 
			// label16
			// 
			this.label16.Location = new System.Drawing.Point(15, 79);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(352, 16);
			this.label16.TabIndex = 47;
			this.label16.Text = "Создать резервную копию калибровочных коэффициентов:";
			// 
			// SetTimePage
			// 
			this.SetTimePage.Controls.Add(this.label26);
			this.SetTimePage.Controls.Add(this.TimeDLbl);
			this.SetTimePage.Controls.Add(this.label24);
			this.SetTimePage.Controls.Add(this.TimeDevLbl);
			this.SetTimePage.Controls.Add(this.label23);
			this.SetTimePage.Controls.Add(this.TimeLbl);
			this.SetTimePage.Controls.Add(this.TimeSyncBtn);
			this.SetTimePage.Location = new System.Drawing.Point(4, 22);
			this.SetTimePage.Name = "SetTimePage";
			this.SetTimePage.Size = new System.Drawing.Size(779, 448);
			this.SetTimePage.TabIndex = 5;
			this.SetTimePage.Text = "Синхронизация времени";
			this.SetTimePage.UseVisualStyleBackColor = true;
			this.SetTimePage.Leave += new System.EventHandler(this.SetTimePage_Leave);
			this.SetTimePage.Enter += new System.EventHandler(this.SetTimePage_Enter);
			// 
			// label26
			// 
			this.label26.Location = new System.Drawing.Point(443, 27);
			this.label26.Name = "label26";
			this.label26.Size = new System.Drawing.Size(259, 47);
			this.label26.TabIndex = 55;
			this.label26.Text = "Расхождение\r\nДней / Часов : Минут : Секунд . Миллисекунд";
			this.label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// TimeDLbl
			// 
			this.TimeDLbl.Font = new System.Drawing.Font("Microsoft Sans Serif", 15F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.TimeDLbl.ForeColor = System.Drawing.Color.Black;
			this.TimeDLbl.Location = new System.Drawing.Point(438, 75);
			this.TimeDLbl.Name = "TimeDLbl";
			this.TimeDLbl.Size = new System.Drawing.Size(277, 34);
			this.TimeDLbl.TabIndex = 54;
			this.TimeDLbl.Text = "18.04.2013 14:13:56";
			this.TimeDLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label24
			// 
			this.label24.Location = new System.Drawing.Point(13, 95);
			this.label24.Name = "label24";
			this.label24.Size = new System.Drawing.Size(136, 23);
			this.label24.TabIndex = 53;
			this.label24.Text = "Время прибора";
			this.label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// TimeDevLbl
			// 
			this.TimeDevLbl.Font = new System.Drawing.Font("Microsoft Sans Serif", 20F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.TimeDevLbl.ForeColor = System.Drawing.Color.Maroon;
			this.TimeDevLbl.Location = new System.Drawing.Point(155, 85);
			this.TimeDevLbl.Name = "TimeDevLbl";
			this.TimeDevLbl.Size = new System.Drawing.Size(277, 34);
			this.TimeDevLbl.TabIndex = 52;
			this.TimeDevLbl.Text = "18.04.2013 14:13:56";
			// 
			// label23
			// 
			this.label23.Location = new System.Drawing.Point(13, 61);
			this.label23.Name = "label23";
			this.label23.Size = new System.Drawing.Size(136, 23);
			this.label23.TabIndex = 51;
			this.label23.Text = "Время компьютера";
			this.label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// TimeLbl
			// 
			this.TimeLbl.Font = new System.Drawing.Font("Microsoft Sans Serif", 20F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.TimeLbl.ForeColor = System.Drawing.Color.Green;
			this.TimeLbl.Location = new System.Drawing.Point(155, 51);
			this.TimeLbl.Name = "TimeLbl";
			this.TimeLbl.Size = new System.Drawing.Size(277, 34);
			this.TimeLbl.TabIndex = 50;
			this.TimeLbl.Text = "18.04.2013 14:13:56";
			// 
			// TimeSyncBtn
			// 
			this.TimeSyncBtn.AcceptsFocus = false;
			appearance16.Image = resources.GetObject("appearance28.Image");
			this.TimeSyncBtn.Appearance = appearance16;
			this.TimeSyncBtn.Location = new System.Drawing.Point(14, 12);
			this.TimeSyncBtn.Name = "TimeSyncBtn";
			this.TimeSyncBtn.Size = new System.Drawing.Size(257, 34);
			this.TimeSyncBtn.TabIndex = 49;
			this.TimeSyncBtn.Text = "Синхронизировать время прибора";
			this.TimeSyncBtn.Click += new System.EventHandler(this.TimeSyncBtn_Click);
			// 
			// TreePanel
			// 
			this.TreePanel.Controls.Add(this.Tree);
			this.TreePanel.Dock = System.Windows.Forms.DockStyle.Left;
			this.TreePanel.Location = new System.Drawing.Point(0, 52);
			this.TreePanel.Name = "TreePanel";
			this.TreePanel.Size = new System.Drawing.Size(192, 636);
			this.TreePanel.TabIndex = 1;
			// 
			// Tree
			// 
			this.Tree.AcceptsFocus = Infragistics.Win.DefaultableBoolean.True;
			appearance12.BackColor2 = System.Drawing.Color.Silver;
			this.Tree.Appearance = appearance12;
			this.Tree.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset;
			this.Tree.ColumnSpacing = 3;
			this.Tree.Dock = System.Windows.Forms.DockStyle.Fill;
			ultraExplorerBarItem1.Checked = true;
			ultraExplorerBarGroup1.Items.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem[] {
																													   ultraExplorerBarItem1,
																													   ultraExplorerBarItem2});
			ultraExplorerBarGroup1.ItemSettings.HotTrackBorderStyle = Infragistics.Win.UIElementBorderStyle.Inset;
			ultraExplorerBarGroup1.ItemSettings.HotTracking = Infragistics.Win.DefaultableBoolean.True;
			ultraExplorerBarGroup1.ItemSettings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.HighlightEntireItem;
			ultraExplorerBarGroup1.ItemSettings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.True;
			ultraExplorerBarGroup1.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.True;
			ultraExplorerBarGroup2.Expanded = false;
			ultraExplorerBarGroup2.Items.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem[] {
																													   ultraExplorerBarItem3});
			this.Tree.Groups.AddRange(new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup[] {
																											   ultraExplorerBarGroup1,
																											   ultraExplorerBarGroup2});
			this.Tree.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.False;
			appearance32.BackColor2 = System.Drawing.Color.LightSteelBlue;
			this.Tree.GroupSettings.AppearancesSmall.Appearance = appearance32;
			appearance31.BackColor = System.Drawing.Color.WhiteSmoke;
			appearance31.BackColor2 = System.Drawing.Color.Gray;
			appearance31.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			this.Tree.GroupSettings.AppearancesSmall.HeaderAppearance = appearance31;
			this.Tree.GroupSpacing = 0;
			this.Tree.ImageListSmall = this.TreeimageList;
			this.Tree.ItemSettings.AllowDragCopy = Infragistics.Win.UltraWinExplorerBar.ItemDragStyle.Allow;
			this.Tree.ItemSettings.AllowDragMove = Infragistics.Win.UltraWinExplorerBar.ItemDragStyle.Allow;
			appearance34.BackColor = System.Drawing.Color.White;
			appearance34.BackColor2 = System.Drawing.Color.DarkOrange;
			appearance34.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance34.BorderColor = System.Drawing.Color.Blue;
			appearance34.FontData.BoldAsString = "True";
			appearance34.FontData.ItalicAsString = "False";
			appearance34.FontData.StrikeoutAsString = "False";
			appearance34.FontData.UnderlineAsString = "False";
			appearance34.ForeColor = System.Drawing.Color.MediumBlue;
			appearance34.TextHAlignAsString = "Left";
			this.Tree.ItemSettings.AppearancesSmall.CheckedAppearance = appearance34;
			this.Tree.Location = new System.Drawing.Point(0, 0);
			this.Tree.Name = "Tree";
			this.Tree.ShowDefaultContextMenu = false;
			this.Tree.Size = new System.Drawing.Size(192, 636);
			this.Tree.Style = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle.Toolbox;
			this.Tree.TabIndex = 0;
			this.Tree.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.Tree.ItemCheckStateChanging += new Infragistics.Win.UltraWinExplorerBar.ItemCheckStateChangingEventHandler(this.Tree_ItemCheckStateChanging);
			// 
			// TreeimageList
			// 
			this.TreeimageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("TreeimageList.ImageStream")));
			this.TreeimageList.TransparentColor = System.Drawing.Color.Transparent;
			this.TreeimageList.Images.SetKeyName(0, "");
			this.TreeimageList.Images.SetKeyName(1, "");
			this.TreeimageList.Images.SetKeyName(2, "");
			this.TreeimageList.Images.SetKeyName(3, "");
			this.TreeimageList.Images.SetKeyName(4, "");
			this.TreeimageList.Images.SetKeyName(5, "");
			this.TreeimageList.Images.SetKeyName(6, "");
			this.TreeimageList.Images.SetKeyName(7, "");
			this.TreeimageList.Images.SetKeyName(8, "");
			// 
			// splitter1
			// 
			this.splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.splitter1.Location = new System.Drawing.Point(192, 52);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(7, 636);
			this.splitter1.TabIndex = 2;
			this.splitter1.TabStop = false;
			// 
			// ParamPnl
			// 
			this.ParamPnl.BackColor = System.Drawing.SystemColors.Control;
			this.ParamPnl.Controls.Add(this.SettingsPnl);
			this.ParamPnl.Controls.Add(this.splitter2);
			this.ParamPnl.Controls.Add(this.LogPnl);
			this.ParamPnl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ParamPnl.Location = new System.Drawing.Point(199, 52);
			this.ParamPnl.Name = "ParamPnl";
			this.ParamPnl.Size = new System.Drawing.Size(813, 636);
			this.ParamPnl.TabIndex = 0;
			// 
			// SettingsPnl
			// 
			this.SettingsPnl.Controls.Add(this.GeneralTabs);
			this.SettingsPnl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.SettingsPnl.Location = new System.Drawing.Point(0, 0);
			this.SettingsPnl.Name = "SettingsPnl";
			this.SettingsPnl.Size = new System.Drawing.Size(813, 478);
			this.SettingsPnl.TabIndex = 2;
			// 
			// GeneralTabs
			// 
			this.GeneralTabs.Controls.Add(this.ultraTabSharedControlsPage1);
			this.GeneralTabs.Controls.Add(this.COMsettingsTab);
			this.GeneralTabs.Controls.Add(this.EL4019Tab);
			this.GeneralTabs.Dock = System.Windows.Forms.DockStyle.Fill;
			this.GeneralTabs.Location = new System.Drawing.Point(0, 0);
			this.GeneralTabs.Name = "GeneralTabs";
			appearance33.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(192)), ((System.Byte)(128)));
			this.GeneralTabs.SelectedTabAppearance = appearance33;
			this.GeneralTabs.SharedControlsPage = this.ultraTabSharedControlsPage1;
			this.GeneralTabs.Size = new System.Drawing.Size(813, 478);
			this.GeneralTabs.SpaceAfterTabs = new Infragistics.Win.DefaultableInteger(0);
			this.GeneralTabs.SpaceBeforeTabs = new Infragistics.Win.DefaultableInteger(0);
			this.GeneralTabs.TabIndex = 1;
			this.GeneralTabs.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.LeftTop;
			ultraTab8.AllowMoving = Infragistics.Win.DefaultableBoolean.False;
			ultraTab8.Key = "COMsettings";
			ultraTab8.TabPage = this.COMsettingsTab;
			ultraTab8.Text = "COM";
			ultraTab9.Key = "UniDev";
			ultraTab9.TabPage = this.EL4019Tab;
			ultraTab9.Text = "EL-4019";
			this.GeneralTabs.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
																								  ultraTab8,
																								  ultraTab9});
			this.GeneralTabs.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
			this.GeneralTabs.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.VisualStudio2005;
			this.GeneralTabs.SelectedTabChanged += new Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventHandler(this.GeneralTabs_SelectedTabChanged);
			// 
			// ultraTabSharedControlsPage1
			// 
			this.ultraTabSharedControlsPage1.Location = new System.Drawing.Point(-10000, -10000);
			this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
			this.ultraTabSharedControlsPage1.Size = new System.Drawing.Size(787, 474);
			// 
			// splitter2
			// 
			this.splitter2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.splitter2.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.splitter2.Location = new System.Drawing.Point(0, 478);
			this.splitter2.Name = "splitter2";
			this.splitter2.Size = new System.Drawing.Size(813, 6);
			this.splitter2.TabIndex = 1;
			this.splitter2.TabStop = false;
			// 
			// LogPnl
			// 
			this.LogPnl.Controls.Add(this.LogList);
			this.LogPnl.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.LogPnl.Location = new System.Drawing.Point(0, 484);
			this.LogPnl.Name = "LogPnl";
			this.LogPnl.Size = new System.Drawing.Size(813, 152);
			this.LogPnl.TabIndex = 0;
			// 
			// LogList
			// 
			this.LogList.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.LogList.Location = new System.Drawing.Point(8, 8);
			this.LogList.Name = "LogList";
			this.LogList.Size = new System.Drawing.Size(796, 134);
			this.LogList.TabIndex = 0;
			// 
			// uToolbars
			// 
			appearance35.BackColor = System.Drawing.Color.Lavender;
			appearance35.BackColor2 = System.Drawing.Color.CornflowerBlue;
			appearance35.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
			this.uToolbars.Appearance = appearance35;
			this.uToolbars.DesignerFlags = 1;
			appearance44.BackColor = System.Drawing.Color.Lavender;
			appearance44.BackColor2 = System.Drawing.Color.CornflowerBlue;
			appearance44.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
			this.uToolbars.DockAreaAppearance = appearance44;
			this.uToolbars.DockWithinContainer = this;
			this.uToolbars.MenuAnimationStyle = Infragistics.Win.UltraWinToolbars.MenuAnimationStyle.HighlightOuterShadow;
			this.uToolbars.ShowFullMenusDelay = 500;
			this.uToolbars.ShowMenuShadows = Infragistics.Win.DefaultableBoolean.True;
			this.uToolbars.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.OfficeXP;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.IsMainMenuBar = true;
			ultraToolbar1.Text = "MainMenuBar";
			ultraToolbar1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							  popupMenuTool1,
																							  popupMenuTool2});
			ultraToolbar2.DockedColumn = 0;
			ultraToolbar2.DockedRow = 1;
			ultraToolbar2.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar2.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar2.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar2.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar2.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.True;
			ultraToolbar2.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar2.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar2.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.True;
			ultraToolbar2.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar2.Text = "MajorBtnToolbar";
			ultraToolbar2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							  buttonTool1,
																							  buttonTool2,
																							  buttonTool8});
			ultraToolbar3.DockedColumn = 1;
			ultraToolbar3.DockedRow = 1;
			ultraToolbar3.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar3.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar3.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar3.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar3.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.True;
			ultraToolbar3.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar3.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar3.Text = "GraphikTools";
			stateButtonTool2.Checked = true;
			stateButtonTool3.InstanceProps.IsFirstInGroup = true;
			buttonTool6.InstanceProps.IsFirstInGroup = true;
			ultraToolbar3.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							  stateButtonTool1,
																							  stateButtonTool2,
																							  stateButtonTool3,
																							  stateButtonTool4,
																							  buttonTool3,
																							  buttonTool4,
																							  buttonTool5,
																							  stateButtonTool5,
																							  stateButtonTool6,
																							  buttonTool6});
			this.uToolbars.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
																									  ultraToolbar1,
																									  ultraToolbar2,
																									  ultraToolbar3});
			popupMenuTool3.SharedProps.Caption = "Файл";
			popupMenuTool3.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							   buttonTool7,
																							   buttonTool15});
			popupMenuTool4.SharedProps.Caption = "Помощь";
			popupMenuTool4.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							   buttonTool16,
																							   buttonTool17});
			appearance46.Image = resources.GetObject("appearance13.Image");
			buttonTool18.SharedProps.AppearancesSmall.Appearance = appearance46;
			buttonTool18.SharedProps.Caption = "Загрузить";
			buttonTool18.SharedProps.ToolTipText = "Загрузить сохраненные параметры прибора";
			appearance49.Image = resources.GetObject("appearance14.Image");
			buttonTool19.SharedProps.AppearancesSmall.Appearance = appearance49;
			buttonTool19.SharedProps.Caption = "Сохранить";
			buttonTool19.SharedProps.ToolTipText = "Сохранить параметры прибора";
			appearance50.Image = resources.GetObject("appearance15.Image");
			stateButtonTool7.SharedProps.AppearancesSmall.Appearance = appearance50;
			stateButtonTool7.SharedProps.Caption = "Сглаживание";
			stateButtonTool7.SharedProps.ToolTipText = "Сглаживание";
			stateButtonTool8.Checked = true;
			appearance51.Image = resources.GetObject("appearance16.Image");
			stateButtonTool8.SharedProps.AppearancesSmall.Appearance = appearance51;
			stateButtonTool8.SharedProps.Caption = "Список";
			stateButtonTool8.SharedProps.ToolTipText = "Список графиков";
			appearance52.Image = resources.GetObject("appearance17.Image");
			stateButtonTool9.SharedProps.AppearancesSmall.Appearance = appearance52;
			stateButtonTool9.SharedProps.Caption = "ZoomingTool";
			stateButtonTool9.SharedProps.ToolTipText = "Масштабирование (Ctrl+LMouseBtn)";
			appearance53.Image = resources.GetObject("appearance18.Image");
			stateButtonTool10.SharedProps.AppearancesSmall.Appearance = appearance53;
			stateButtonTool10.SharedProps.Caption = "SqZoomTool";
			stateButtonTool10.SharedProps.ToolTipText = "Показать область (Alt+LMouseBtn)";
			appearance54.Image = resources.GetObject("appearance19.Image");
			buttonTool20.SharedProps.AppearancesSmall.Appearance = appearance54;
			buttonTool20.SharedProps.Caption = "sZoomAllTool";
			buttonTool20.SharedProps.ToolTipText = "Общий автомасштаб";
			appearance55.Image = resources.GetObject("appearance20.Image");
			stateButtonTool11.SharedProps.AppearancesSmall.Appearance = appearance55;
			stateButtonTool11.SharedProps.Caption = "PanTool";
			stateButtonTool11.SharedProps.ToolTipText = "Перемещение (Shift+LMouseBtn)";
			appearance56.Image = resources.GetObject("appearance21.Image");
			stateButtonTool12.SharedProps.AppearancesSmall.Appearance = appearance56;
			stateButtonTool12.SharedProps.Caption = "sAlignVisTool";
			stateButtonTool12.SharedProps.ToolTipText = "Повернуть график на 90°";
			appearance57.Image = resources.GetObject("appearance22.Image");
			buttonTool21.SharedProps.AppearancesSmall.Appearance = appearance57;
			buttonTool21.SharedProps.Caption = "ImageFileTool";
			buttonTool21.SharedProps.ToolTipText = "Сохранить изображение графика в файл";
			buttonTool22.SharedProps.Caption = "Справка";
			buttonTool23.SharedProps.Caption = "О программе";
			appearance58.Image = resources.GetObject("appearance23.Image");
			buttonTool24.SharedProps.AppearancesSmall.Appearance = appearance58;
			buttonTool24.SharedProps.Caption = "LOGTool";
			buttonTool24.SharedProps.ToolTipText = "Протоколирование обмена";
			appearance59.Image = resources.GetObject("appearance24.Image");
			buttonTool25.SharedProps.AppearancesSmall.Appearance = appearance59;
			buttonTool25.SharedProps.Caption = "XautoMaxtool";
			buttonTool25.SharedProps.ToolTipText = "Автомасштаб по увеличению времени";
			appearance60.Image = resources.GetObject("appearance25.Image");
			buttonTool26.SharedProps.AppearancesLarge.Appearance = appearance60;
			appearance61.Image = resources.GetObject("appearance26.Image");
			buttonTool26.SharedProps.AppearancesSmall.Appearance = appearance61;
			buttonTool26.SharedProps.Caption = "ClearAllSeriesTool";
			buttonTool26.SharedProps.ToolTipText = "Очистить график";
			this.uToolbars.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							  popupMenuTool3,
																							  popupMenuTool4,
																							  buttonTool18,
																							  buttonTool19,
																							  stateButtonTool7,
																							  stateButtonTool8,
																							  stateButtonTool9,
																							  stateButtonTool10,
																							  buttonTool20,
																							  stateButtonTool11,
																							  stateButtonTool12,
																							  buttonTool21,
																							  buttonTool22,
																							  buttonTool23,
																							  buttonTool24,
																							  buttonTool25,
																							  buttonTool26});
			this.uToolbars.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
			this.uToolbars.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.uToolbars.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
			// 
			// _Form1_Toolbars_Dock_Area_Top
			// 
			this._Form1_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._Form1_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.Lavender;
			this._Form1_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._Form1_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._Form1_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._Form1_Toolbars_Dock_Area_Top.Name = "_Form1_Toolbars_Dock_Area_Top";
			this._Form1_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1012, 52);
			this._Form1_Toolbars_Dock_Area_Top.ToolbarsManager = this.uToolbars;
			// 
			// _Form1_Toolbars_Dock_Area_Bottom
			// 
			this._Form1_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._Form1_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.Lavender;
			this._Form1_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._Form1_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._Form1_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 688);
			this._Form1_Toolbars_Dock_Area_Bottom.Name = "_Form1_Toolbars_Dock_Area_Bottom";
			this._Form1_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1012, 0);
			this._Form1_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.uToolbars;
			// 
			// _Form1_Toolbars_Dock_Area_Left
			// 
			this._Form1_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._Form1_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.Lavender;
			this._Form1_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._Form1_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._Form1_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 52);
			this._Form1_Toolbars_Dock_Area_Left.Name = "_Form1_Toolbars_Dock_Area_Left";
			this._Form1_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 636);
			this._Form1_Toolbars_Dock_Area_Left.ToolbarsManager = this.uToolbars;
			// 
			// _Form1_Toolbars_Dock_Area_Right
			// 
			this._Form1_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._Form1_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.Lavender;
			this._Form1_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._Form1_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._Form1_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1012, 52);
			this._Form1_Toolbars_Dock_Area_Right.Name = "_Form1_Toolbars_Dock_Area_Right";
			this._Form1_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 636);
			this._Form1_Toolbars_Dock_Area_Right.ToolbarsManager = this.uToolbars;
			// 
			// statusBar
			// 
			this.statusBar.Enabled = false;
			this.statusBar.Location = new System.Drawing.Point(0, 688);
			this.statusBar.Name = "statusBar";
			this.statusBar.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
																						 this.versionPnl,
																						 this.Ucount,
																						 this.ProtocolPnl,
																						 this.prBlink});
			this.statusBar.ShowPanels = true;
			this.statusBar.Size = new System.Drawing.Size(1012, 22);
			this.statusBar.TabIndex = 7;
			// 
			// versionPnl
			// 
			this.versionPnl.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents;
			this.versionPnl.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None;
			this.versionPnl.Name = "versionPnl";
			this.versionPnl.Text = "ver. 1.00.0000";
			this.versionPnl.Width = 86;
			// 
			// Ucount
			// 
			this.Ucount.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents;
			this.Ucount.Icon = ((System.Drawing.Icon)(resources.GetObject("Ucount.Icon")));
			this.Ucount.Name = "Ucount";
			this.Ucount.Text = "8 портов; 18 устройств";
			this.Ucount.Width = 155;
			// 
			// ProtocolPnl
			// 
			this.ProtocolPnl.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents;
			this.ProtocolPnl.Icon = ((System.Drawing.Icon)(resources.GetObject("ProtocolPnl.Icon")));
			this.ProtocolPnl.Name = "ProtocolPnl";
			this.ProtocolPnl.Text = "MODBUS";
			this.ProtocolPnl.Width = 85;
			// 
			// prBlink
			// 
			this.prBlink.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
			this.prBlink.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents;
			this.prBlink.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None;
			this.prBlink.Icon = ((System.Drawing.Icon)(resources.GetObject("prBlink.Icon")));
			this.prBlink.Name = "prBlink";
			this.prBlink.Width = 31;
			// 
			// timer500
			// 
			this.timer500.Enabled = true;
			this.timer500.Interval = 500;
			this.timer500.Tick += new System.EventHandler(this.timer500_Tick);
			// 
			// ultraToolTipManager1
			// 
			this.ultraToolTipManager1.ContainingControl = this;
			// 
			// TimerGrid
			// 
			this.TimerGrid.Interval = 500;
			this.TimerGrid.Tick += new System.EventHandler(this.timer2_Tick);
			// 
			// PensColorList
			// 
			this.PensColorList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("PensColorList.ImageStream")));
			this.PensColorList.TransparentColor = System.Drawing.Color.Transparent;
			this.PensColorList.Images.SetKeyName(0, "1.bmp");
			this.PensColorList.Images.SetKeyName(1, "2.bmp");
			this.PensColorList.Images.SetKeyName(2, "3.bmp");
			this.PensColorList.Images.SetKeyName(3, "4.bmp");
			this.PensColorList.Images.SetKeyName(4, "5.bmp");
			this.PensColorList.Images.SetKeyName(5, "6.bmp");
			this.PensColorList.Images.SetKeyName(6, "7.bmp");
			this.PensColorList.Images.SetKeyName(7, "8.bmp");
			this.PensColorList.Images.SetKeyName(8, "9.bmp");
			this.PensColorList.Images.SetKeyName(9, "10.bmp");
			this.PensColorList.Images.SetKeyName(10, "11.bmp");
			this.PensColorList.Images.SetKeyName(11, "12.bmp");
			this.PensColorList.Images.SetKeyName(12, "13.bmp");
			this.PensColorList.Images.SetKeyName(13, "14.bmp");
			this.PensColorList.Images.SetKeyName(14, "15.bmp");
			this.PensColorList.Images.SetKeyName(15, "16.bmp");
			this.PensColorList.Images.SetKeyName(16, "17.bmp");
			this.PensColorList.Images.SetKeyName(17, "18.bmp");
			this.PensColorList.Images.SetKeyName(18, "19.bmp");
			this.PensColorList.Images.SetKeyName(19, "20.bmp");
			this.PensColorList.Images.SetKeyName(20, "21.bmp");
			this.PensColorList.Images.SetKeyName(21, "22.bmp");
			this.PensColorList.Images.SetKeyName(22, "23.bmp");
			this.PensColorList.Images.SetKeyName(23, "24.bmp");
			this.PensColorList.Images.SetKeyName(24, "25.bmp");
			this.PensColorList.Images.SetKeyName(25, "26.bmp");
			this.PensColorList.Images.SetKeyName(26, "27.bmp");
			this.PensColorList.Images.SetKeyName(27, "28.bmp");
			// 
			// OpenFileDialog
			// 
			this.OpenFileDialog.FileName = "openFileDialog1";
			// 
			// TimeTimer
			// 
			this.TimeTimer.Interval = 1000;
			this.TimeTimer.Tick += new System.EventHandler(this.TimeTimer_Tick);
			// 
			// MainForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(1012, 710);
			this.Controls.Add(this.ParamPnl);
			this.Controls.Add(this.splitter1);
			this.Controls.Add(this.TreePanel);
			this.Controls.Add(this._Form1_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._Form1_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._Form1_Toolbars_Dock_Area_Top);
			this.Controls.Add(this._Form1_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this.statusBar);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "MainForm";
			this.Text = "MODBUS_config";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Load += new System.EventHandler(this.MainForm_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
			this.COMsettingsTab.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.AddrHi)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.AddrLo)).EndInit();
			this.EL4019Tab.ResumeLayout(false);
			this.Param40XXtab.ResumeLayout(false);
			this.ConnectTab.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.TEXTEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ModelEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.VarEdit)).EndInit();
			this.groupBox2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.Addressedit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.SerialEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.VerHardEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.VerSoftEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.TypeEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.IdentGrid)).EndInit();
			this.ValuesTab.ResumeLayout(false);
			this.ValuesTab.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.GridsTabs)).EndInit();
			this.GridsTabs.ResumeLayout(false);
			this.ultraTabSharedControlsPage2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.TreeXXPnl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.OprPeriodDev)).EndInit();
			this.GraphTab.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.GraphGrid)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.uniChart)).EndInit();
			this.OTKpage.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.OTKgrid)).EndInit();
			this.groupBox3.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ModelEditOTK)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.VarEditOTK)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.SNEdit)).EndInit();
			this.AdjusterPage.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.AdjusteRgrid)).EndInit();
			this.groupBox4.ResumeLayout(false);
			this.groupBox4.PerformLayout();
			this.SetTimePage.ResumeLayout(false);
			this.TreePanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.Tree)).EndInit();
			this.ParamPnl.ResumeLayout(false);
			this.SettingsPnl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.GeneralTabs)).EndInit();
			this.GeneralTabs.ResumeLayout(false);
			this.LogPnl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.uToolbars)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.versionPnl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.Ucount)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ProtocolPnl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.prBlink)).EndInit();
			this.ResumeLayout(false);

		}
	}
}
