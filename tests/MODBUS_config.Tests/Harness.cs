// Test harness of MODBUS_config: a serial line in a fresh folder (a socat pty pair, one end linked there as COM7)
// with the device stand-in (stubs/Device, map 4000.txt) or a device the test plays itself on the other end, and
// MainForm run on its own UI thread as Main starts it, its message boxes, file dialogs and finished progress
// windows answered by a timer. Needs socat, mono, LD_PRELOAD=stubs/pty/libptyshim.so and a display.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinToolbars;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MODBUS_config.Tests
{
	sealed class Line : IDisposable
	{
		public const string Port = "COM7";
		public readonly string Dir = Path.Combine(Path.GetTempPath(), "mbtest" + Guid.NewGuid().ToString("N").Substring(0, 8));
		readonly List<Process> procs = new List<Process>();
		Process device;
		FileStream dev;

		public Line(bool standIn = true)
		{
			string root = AppDomain.CurrentDomain.BaseDirectory;
			while (!Directory.Exists(Path.Combine(root, "stubs", "Device")))
				root = Path.GetDirectoryName(root.TrimEnd('/'));
			Directory.CreateDirectory(Path.Combine(Dir, "4000"));
			foreach (string f in Directory.GetFiles(Path.Combine(root, "src", "MODBUS_config", "4000")))
				File.Copy(f, Path.Combine(Dir, "4000", Path.GetFileName(f)));
			Start("socat", $"PTY,link={Dir}/{Port},raw,echo=0 PTY,link={Dir}/dev,raw,echo=0");
			for (int i = 0; i < 100 && !(File.Exists(Dir + "/dev") && File.Exists(Dir + "/" + Port)); i++)
				Thread.Sleep(50);
			if (standIn)
				(device = Start("mono", $"{root}/stubs/Device/bin/Debug/net48/Device.exe {Dir}/dev {root}/stubs/Device/maps/4000.txt")).StandardOutput.ReadLine();
			Environment.CurrentDirectory = Dir;
			Constants.ApplicationDIR = Dir;
			Constants.LOGfile = Dir + "\\exchange.log";
			Constants.EnableLOG = false;
			Constants.LOGLength = 10000;
		}

		Process Start(string exe, string args)
		{
			var p = Process.Start(new ProcessStartInfo(exe, args) { UseShellExecute = false, RedirectStandardOutput = true });
			procs.Add(p);
			return p;
		}

		/// <summary>The devices fall silent</summary>
		public void Unplug() { device.Kill(); device.WaitForExit(); }

		/// <summary>Plays the device: each request gets answer(request) back (none for null)</summary>
		public void Play(Func<byte[], byte[]> answer)
		{
			dev = new FileStream(Dir + "/dev", FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1);
			new Thread(() =>
			{
				var q = new List<byte>();
				var b = new byte[256];
				try
				{
					for (int n; (n = dev.Read(b, 0, b.Length)) > 0;)
					{
						q.AddRange(b.Take(n));
						int len = q.Count < 7 ? 8 : (q[1] == 0x0F || q[1] == 0x10) ? 9 + q[6] : 8;
						if (q.Count < len)
							continue;
						byte[] a = answer(q.ToArray());
						q.Clear();
						if (a != null)
							dev.Write(a, 0, a.Length);
					}
				}
				catch { }
			}) { IsBackground = true }.Start();
		}

		public static byte[] Frame(params byte[] b)
		{
			ushort crc = SerialPortClass.CRC16(b, b.Length);
			return b.Concat(new[] { (byte)crc, (byte)(crc >> 8) }).ToArray();
		}

		public void Dispose()
		{
			foreach (Process p in procs)
				try { p.Kill(); p.WaitForExit(2000); } catch { }
			dev?.Dispose();
			Environment.CurrentDirectory = Path.GetTempPath();
			try { Directory.Delete(Dir, true); } catch { }
		}
	}

	/// <summary>MainForm on its own UI thread; reflection reaches its private members</summary>
	sealed class Ui
	{
		public MainForm F;
		/// <summary>Texts of the message boxes and of the progress windows that ended with a message</summary>
		public readonly List<string> Msgs = new List<string>();
		public DialogResult Answer = DialogResult.Yes;
		/// <summary>The file that the file dialogs choose</summary>
		public string FileName;
		/// <summary>Any other modal window</summary>
		public Action<Form> OnForm;
		readonly List<Exception> errors = new List<Exception>();
		readonly Dictionary<Form, DateTime> answered = new Dictionary<Form, DateTime>();

		public static void Run(Action<Ui> body)
		{
			Exception fault = null;
			var t = new Thread(() =>
			{
				var ui = new Ui();
				System.Threading.ThreadExceptionEventHandler onError = (s, e) => ui.errors.Add(e.Exception);
				Application.ThreadException += onError;
				var tm = new System.Windows.Forms.Timer { Interval = 50 };
				tm.Tick += (s, e) => ui.AnswerDialogs();
				try
				{
					MainForm.MForm = ui.F = new MainForm();
					ui.F.COMSearch();
					ui.F.Show();
					tm.Start();
					ui.Pump(100);
					body(ui);
					Assert.Empty(ui.errors);
				}
				catch (Exception e) { fault = e; }
				finally
				{
					tm.Dispose();
					foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
						if (f != ui.F) f.Close();
					ui.F?.Dispose();
					MainForm.MForm = null;
					Application.ThreadException -= onError;
				}
			}) { IsBackground = true };
			t.SetApartmentState(ApartmentState.STA);
			t.Start();
			if (!t.Join(180000))
				throw new TimeoutException("the window hangs");
			if (fault != null)
				throw new Exception(fault.Message, fault);
		}

		void AnswerDialogs()
		{
			Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal);
			if (top == null || answered.TryGetValue(top, out DateTime t) && (DateTime.Now - t).TotalSeconds < 1)
				return;
			if (top.GetType().Name == "MessageBoxForm")
			{
				Msgs.Add((string)Field(top, "msgbox_text"));
				top.DialogResult = Answer;
			}
			else if (top is ProgressForm)
			{
				if (!(bool)Field(top, "Ended"))
					return;
				Msgs.Add(((Label)Field(top, "MsgLbl")).Text);
				top.DialogResult = DialogResult.OK;
			}
			else if (top.GetType().Name == "DialogForm")
			{
				foreach (FileDialog d in new FileDialog[] { Get<SaveFileDialog>("SaveFileDialog"), Get<OpenFileDialog>("OpenFileDialog") })
					if (Field(d, "form") == top)
					{
						((ComboBox)Field(d, "fileNameComboBox")).Text = FileName;
						top.BeginInvoke((MethodInvoker)(() => typeof(FileDialog).GetMethod("OnClickOpenSaveButton", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(d, new object[] { null, EventArgs.Empty })));
					}
			}
			else if (OnForm != null)
				OnForm(top);
			answered[top] = DateTime.Now;
		}

		public static object Field(object o, string name)
		{
			for (Type t = o.GetType(); t != null; t = t.BaseType)
			{
				FieldInfo f = t.GetField(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
				if (f != null)
					return f.GetValue(o);
			}
			throw new MissingFieldException(o.GetType().Name, name);
		}

		public T Get<T>(string name) { return (T)Field(F, name); }

		public object Call(string name, params object[] args)
		{
			try { return typeof(MainForm).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(F, args); }
			catch (TargetInvocationException e) { throw e.InnerException; }
		}

		/// <summary>Clicks a control of the form (its Click event)</summary>
		public void Click(string control) { Click(Get<Control>(control)); }

		public void Click(Control c)
		{
			typeof(Control).GetMethod("OnClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(c, new object[] { EventArgs.Empty });
			Pump(50);
		}

		/// <summary>Clicks a toolbar or menu tool</summary>
		public void Tool(string key)
		{
			var m = Get<UltraToolbarsManager>("uToolbars");
			typeof(UltraToolbarsManager).GetMethod("Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(m, new object[] { m.Tools[key] });
			Pump(50);
		}

		/// <summary>Edits a grid cell: BeforeEdit, the new value, AfterEdit</summary>
		public void Edit(C1FlexGrid g, int row, int col, object value)
		{
			Call("TreeXXPnl_BeforeEdit", g, new RowColEventArgs(row, col));
			g[row, col] = value;
			Call("TreeXXPnl_AfterEdit", g, new RowColEventArgs(row, col));
			Pump(50);
		}

		public void Pump(int ms)
		{
			var w = Stopwatch.StartNew();
			do { Application.DoEvents(); Thread.Sleep(10); } while (w.ElapsedMilliseconds < ms);
		}

		public void WaitFor(Func<bool> done, int ms = 15000)
		{
			var w = Stopwatch.StartNew();
			while (!done() && w.ElapsedMilliseconds < ms)
				Pump(20);
			Assert.True(done(), "timed out; messages: " + string.Join(" / ", Msgs) + "; log: " + string.Join(" / ", Get<ListBox>("LogList").Items.Cast<string>()));
		}

		public bool Logged(string text)
		{
			return Get<ListBox>("LogList").Items.Cast<string>().Any(s => s.Contains(text));
		}

		public UltraExplorerBarItem[] Items()
		{
			return Get<UltraExplorerBar>("Tree").Groups[Line.Port].Items.Cast<UltraExplorerBarItem>().ToArray();
		}

		/// <summary>Chooses a tree item as a click on it does</summary>
		public void Choose(UltraExplorerBarItem item)
		{
			Call("Tree_ItemCheckStateChanging", Get<UltraExplorerBar>("Tree"), new CancelableItemEventArgs(item));
			item.Checked = true;
			Pump(50);
		}

		/// <summary>Searches the addresses from..to of the port (COM tab, "Начать поиск") until the search ends</summary>
		public void Search(int from, int to)
		{
			Choose(Items()[0]);
			Get<NumericUpDown>("AddrLo").Value = from;
			Get<NumericUpDown>("AddrHi").Value = to;
			Click("SearchDev");
			WaitFor(() => !Get<bool>("Processing"), 60000);
		}

		/// <summary>Searches addresses 1..2 and opens the device at the given one from the tree</summary>
		public Dev_Universal_Class Open(int address)
		{
			Search(1, 2);
			UltraExplorerBarItem it = Items().First(i => i.Key == "USO" && ((DevBaseClass)i.Tag).Address == address);
			Choose(it);
			return (Dev_Universal_Class)it.Tag;
		}
	}
}
