/*
 * Declares the main form's controls and the state shared by its event handlers, its worker methods
 * and its timers. Worker code and callbacks talk to the UI thread only through plain fields:
 * message lists that timer500_Tick drains, flags such as NeedRefreshTree, EndThread and StopRW,
 * and the control values copied into Ad, BC, PDC and Pt before a write thread starts. The
 * constructor builds the helper windows once, and Dispose releases them together with the designer
 * components.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTabControl;

namespace MODBUS_config
{
	public partial class MainForm : Form
	{
		#region Элементы формы
		/// <summary>
		/// Disposed in Dispose together with the three helper windows.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl COMsettingsTab;
		private System.Windows.Forms.GroupBox groupBox1;
		/// <summary>
		/// Newest search messages appear at the top; timer500_Tick fills it from SearchMsg.
		/// </summary>
		private System.Windows.Forms.ListBox SearchList;
		private System.Windows.Forms.NumericUpDown AddrHi;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.NumericUpDown AddrLo;
		private Infragistics.Win.Misc.UltraButton SearchDev;
		private Infragistics.Win.Misc.UltraButton ResetBtn;
		private System.Windows.Forms.ComboBox StopBitCombo;
		private System.Windows.Forms.Label StopBitLbl;
		private System.Windows.Forms.ComboBox ParityCombo;
		private System.Windows.Forms.Label ParityLbl;
		private System.Windows.Forms.ComboBox BaudCombo;
		private System.Windows.Forms.Label BaudLbl;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl EL4019Tab;
		/// <summary>
		/// Index 2 is the graph page and decides whether the GraphikTools toolbar is shown.
		/// </summary>
		private System.Windows.Forms.TabControl Param40XXtab;
		private System.Windows.Forms.TabPage ConnectTab;
		private Infragistics.Win.Misc.UltraButton RESETdev;
		private Infragistics.Win.Misc.UltraButton BLINKdev;
		private Infragistics.Win.Misc.UltraButton TEXTWrBtn;
		private System.Windows.Forms.Label label22;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor TEXTEdit;
		private System.Windows.Forms.Label label20;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor ModelEdit;
		private System.Windows.Forms.Label label21;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor VarEdit;
		private Infragistics.Win.Misc.UltraButton RdIdentify4019btn;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.Label InitDevLbl;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.ComboBox Protocoltype;
		private Infragistics.Win.Misc.UltraButton WrExBtn;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.ComboBox ParityDevCombo;
		private System.Windows.Forms.ComboBox BoudCombo;
		/// <summary>
		/// WrExBtn_Click copies this value into Ad. BoudCombo, ParityDevCombo and Protocoltype
		/// supply BC, PDC and Pt as selected indices.
		/// </summary>
		private System.Windows.Forms.NumericUpDown Addressedit;
		private System.Windows.Forms.Label label8;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor SerialEdit;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label3;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor VerHardEdit;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor VerSoftEdit;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor TypeEdit;
		private System.Windows.Forms.PictureBox pictureBox;
		private System.Windows.Forms.DateTimePicker Date;
		/// <summary>
		/// Shown only for devices that have an InitGrid; its Tag holds that array.
		/// </summary>
		private C1.Win.C1FlexGrid.C1FlexGrid IdentGrid;
		private System.Windows.Forms.TabPage ValuesTab;
		/// <summary>
		/// Holds one tab per Grid_Class of the device, in ParamGrid order; the selected index picks
		/// the grid shown in TreeXXPnl.
		/// </summary>
		private Infragistics.Win.UltraWinTabControl.UltraTabStripControl GridsTabs;
		private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage2;
		/// <summary>
		/// Its Tag holds the selected grid's Parameter_Class[,]. Its named styles (bool,
		/// CenterCenter and others) are also used by ReFreshGrid for every other grid.
		/// </summary>
		private C1.Win.C1FlexGrid.C1FlexGrid TreeXXPnl;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label12;
		/// <summary>
		/// Exchange period in seconds, clamped to 0..100 when exchange starts and stored on the
		/// device in milliseconds.
		/// </summary>
		private C1.Win.C1Input.C1NumericEdit OprPeriodDev;
		/// <summary>
		/// Status text for the default-set, verify and restore commands; ReFreshChannalsTab clears
		/// it.
		/// </summary>
		private System.Windows.Forms.TextBox CalTextEdit;
		private Infragistics.Win.Misc.UltraButton RESTORE_CLB;
		private Infragistics.Win.Misc.UltraButton DEFAULT_SET;
		private Infragistics.Win.Misc.UltraButton VERIFY_CLB;
		private Infragistics.Win.Misc.UltraButton ReFreshGridBtn;
		/// <summary>
		/// Its caption, Обмен or Стоп, is also the start/stop state that ExchangeDevBtn_Click
		/// tests.
		/// </summary>
		private Infragistics.Win.Misc.UltraButton ExchangeBtn;
		private Infragistics.Win.Misc.UltraButton WrParamBtn;
		private System.Windows.Forms.TabPage GraphTab;
		/// <summary>
		/// Rows hold name, poll, display and colour. Column 0 holds the labels, and each other
		/// column keeps its parameter in UserData.
		/// </summary>
		private C1.Win.C1FlexGrid.C1FlexGrid GraphGrid;
		private C1.Win.C1Chart.C1Chart uniChart;
		private System.Windows.Forms.TabPage OTKpage;
		/// <summary>
		/// Its Tag holds the OTK parameter array for the shared edit handlers.
		/// </summary>
		private C1.Win.C1FlexGrid.C1FlexGrid OTKgrid;
		private Infragistics.Win.Misc.UltraButton RdHiden4019btn;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.Label label18;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor ModelEditOTK;
		private System.Windows.Forms.Label label19;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor VarEditOTK;
		/// <summary>
		/// Cast to int for SNWrite.
		/// </summary>
		private C1.Win.C1Input.C1NumericEdit SNEdit;
		private Infragistics.Win.Misc.UltraButton OTKWrite;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.DateTimePicker DateEdit;
		private System.Windows.Forms.TabPage AdjusterPage;
		/// <summary>
		/// Its Tag holds the Adjuster parameter array, which is set again after every adjuster
		/// read.
		/// </summary>
		private C1.Win.C1FlexGrid.C1FlexGrid AdjusteRgrid;
		private System.Windows.Forms.GroupBox groupBox4;
		/// <summary>
		/// Status of the init command, painted before the blocking device call.
		/// </summary>
		private System.Windows.Forms.TextBox InitText;
		private Infragistics.Win.Misc.UltraButton INIT_Btn;
		private System.Windows.Forms.Label label17;
		/// <summary>
		/// Status of the calibration-copy command, painted before the blocking device call.
		/// </summary>
		private System.Windows.Forms.TextBox SaveClbText;
		private Infragistics.Win.Misc.UltraButton SaveCLBBtn;
		private System.Windows.Forms.Label label16;
		private System.Windows.Forms.TabPage SetTimePage;
		private System.Windows.Forms.Label label26;
		private System.Windows.Forms.Label TimeDLbl;
		private System.Windows.Forms.Label label24;
		private System.Windows.Forms.Label TimeDevLbl;
		private System.Windows.Forms.Label label23;
		private System.Windows.Forms.Label TimeLbl;
		private Infragistics.Win.Misc.UltraButton TimeSyncBtn;
		private System.Windows.Forms.Panel TreePanel;
		private Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar Tree;
		private System.Windows.Forms.ImageList TreeimageList;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel ParamPnl;
		private System.Windows.Forms.Panel SettingsPnl;
		private Infragistics.Win.UltraWinTabControl.UltraTabControl GeneralTabs;
		private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
		private System.Windows.Forms.Splitter splitter2;
		private System.Windows.Forms.Panel LogPnl;
		/// <summary>
		/// Capped at 1000 lines by timer500_Tick.
		/// </summary>
		private System.Windows.Forms.ListBox LogList;
		/// <summary>
		/// Owns the GraphikTools and MajorBtnToolbar toolbars that the tab handlers show and hide.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager uToolbars;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _Form1_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _Form1_Toolbars_Dock_Area_Bottom;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _Form1_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _Form1_Toolbars_Dock_Area_Right;
		private System.Windows.Forms.StatusBar statusBar;
		private System.Windows.Forms.StatusBarPanel versionPnl;
		private System.Windows.Forms.StatusBarPanel Ucount;
		private System.Windows.Forms.StatusBarPanel ProtocolPnl;
		/// <summary>
		/// timer500_Tick clears and restores this panel's icon to make it blink.
		/// </summary>
		private System.Windows.Forms.StatusBarPanel prBlink;
		/// <summary>
		/// Its tick drains queued messages, blinks the status icon and finishes tree and exchange
		/// updates.
		/// </summary>
		private System.Windows.Forms.Timer timer500;
		private Infragistics.Win.UltraWinToolTip.UltraToolTipManager ultraToolTipManager1;
		/// <summary>
		/// Enabled while periodic exchange runs.
		/// </summary>
		private System.Windows.Forms.Timer TimerGrid;
		private System.Windows.Forms.SaveFileDialog SaveFileDialog;
		private C1.C1Excel.C1XLBook c1XLBook1;
		private System.Windows.Forms.ImageList PensColorList;
		private System.Windows.Forms.OpenFileDialog OpenFileDialog;
		private System.Windows.Forms.Timer TimeTimer;
		#endregion

		#region Общие данные
		///<summary>Главная форма программы</summary>
		public static MainForm MForm;
		///<summary>Найденные COM-порты (<see cref="SerialPortClass"/>)</summary>
		public ArrayList SerialPorts = new ArrayList();
		///<summary>Вкладка открытого прибора (Tag - прибор)</summary>
		private UltraTab LastDevTab;
		///<summary>Прибор, выбранный в дереве</summary>
		private DevBaseClass CurrentDevice;
		///<summary>Порт, на котором закончился поиск приборов: дерево обновляется по таймеру</summary>
		private SerialPortClass RefreshingPort;
		/// <summary>
		/// Raised together with RefreshingPort. timer500_Tick acts on it only when RefreshingPort
		/// is non-null, rebuilds that port's tree group, then lowers it.
		/// </summary>
		private bool NeedRefreshTree;
		///<summary>Идет поиск приборов (мигает значок в строке состояния)</summary>
		private bool Processing;
		///<summary>Сообщения поиска приборов для списка поиска</summary>
		private ArrayList SearchMsg = new ArrayList();
		///<summary>Сообщения для журнала</summary>
		private ArrayList LogMsg = new ArrayList();
		///<summary>Поток чтения/записи параметров прибора</summary>
		private System.Threading.Thread ReadWriteThread;
		///<summary>Прервать поток чтения/записи</summary>
		private bool StopRW;
		///<summary>Значение ячейки таблицы до редактирования</summary>
		private object GridEditedValue;
		///<summary>Параметры обмена для записи в прибор: адрес, скорость, паритет, протокол</summary>
		private byte Ad, BC, PDC, Pt;
		///<summary>Прибор, у которого закончился периодический обмен</summary>
		private Dev_Universal_Class EndDev;
		/// <summary>
		/// Raised by AfterThread after EndDev is stored; timer500_Tick resets the exchange controls
		/// and lowers it.
		/// </summary>
		private bool EndThread;
		/// <summary>
		/// Copy of prBlink's designer icon, kept because the blink clears the panel's icon.
		/// </summary>
		private System.Drawing.Icon BlinkIco;
		private string prgVersion;
		/// <summary>
		/// Progress window shared by the worker methods through SetProgressValue, SetErrorMsg and
		/// FormHide.
		/// </summary>
		private ProgressForm Progress;
		/// <summary>
		/// Created once in the constructor, shown again on demand and disposed with the form.
		/// </summary>
		private LogoForm AboutWindow;
		private LogPropForm LogPropWindow;
		#endregion

		public MainForm()
		{
			InitializeComponent();
			// Taken right after InitializeComponent, while prBlink still has its icon.
			BlinkIco = prBlink.Icon;
			Version V = typeof(MainForm).Assembly.GetName().Version;
			// Minor is padded to two digits and build to four: assembly version 1.2.35 gives "ver.
			// 1.02.0035".
			prgVersion = "ver. " + V.Major.ToString() + "." + V.Minor.ToString("00") + "." + V.Build.ToString("0000");
			Progress = new ProgressForm();
			AboutWindow = new LogoForm();
			LogPropWindow = new LogPropForm();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// The helper windows are released only on explicit disposal, not on the finalizer
			// path.
			if (disposing)
			{
				if (components != null)
					components.Dispose();
				Progress.Dispose();
				AboutWindow.Dispose();
				LogPropWindow.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
