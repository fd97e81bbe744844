using System;
using System.Windows.Forms;

namespace MODBUS_config
{
	/// <summary>
	/// Окно хода обмена с прибором. Показывается модально, пока работает поток обмена;
	/// поток сообщает о ходе работы через SetProgressValue и завершает окно через FormHide или SetErrorMsg.
	/// </summary>
	public class ProgressForm : Form
	{
		private System.Windows.Forms.Label MsgLbl;
		private System.Windows.Forms.ProgressBar ProgressBar;
		private System.Windows.Forms.Button AbortBtn;

		private object Sync = new object();
		///<summary>Сколько раз окно показано</summary>
		private int ShowCount;
		///<summary>Сколько потоков обмена завершили работу (FormHide, SetErrorMsg)</summary>
		private int EndCount;
		private int PrgValue;
		///<summary>Сообщение последнего завершившегося потока (null - без сообщения)</summary>
		private string ErrMsg;
		///<summary>Окно показывает итог обмена</summary>
		private bool Ended;

		public ProgressForm()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.MsgLbl = new System.Windows.Forms.Label();
			this.ProgressBar = new System.Windows.Forms.ProgressBar();
			this.AbortBtn = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// MsgLbl
			// 
			this.MsgLbl.Location = new System.Drawing.Point(12, 9);
			this.MsgLbl.Name = "MsgLbl";
			this.MsgLbl.Size = new System.Drawing.Size(368, 40);
			this.MsgLbl.TabIndex = 0;
			this.MsgLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// ProgressBar
			// 
			this.ProgressBar.Location = new System.Drawing.Point(12, 56);
			this.ProgressBar.Name = "ProgressBar";
			this.ProgressBar.Size = new System.Drawing.Size(368, 20);
			this.ProgressBar.TabIndex = 1;
			// 
			// AbortBtn
			// 
			this.AbortBtn.Location = new System.Drawing.Point(152, 88);
			this.AbortBtn.Name = "AbortBtn";
			this.AbortBtn.Size = new System.Drawing.Size(88, 24);
			this.AbortBtn.TabIndex = 2;
			this.AbortBtn.Text = "Прервать";
			this.AbortBtn.Click += new System.EventHandler(this.AbortBtn_Click);
			// 
			// ProgressForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.AutoSize = true;
			this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly;
			this.ClientSize = new System.Drawing.Size(392, 122);
			this.ControlBox = false;
			this.Controls.Add(this.AbortBtn);
			this.Controls.Add(this.ProgressBar);
			this.Controls.Add(this.MsgLbl);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "ProgressForm";
			this.Padding = new System.Windows.Forms.Padding(0, 0, 0, 7);
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.VisibleChanged += new System.EventHandler(this.ProgressForm_VisibleChanged);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Показать окно модально, пока поток обмена не вызовет FormHide или пока пользователь не закроет окно
		/// </summary>
		public void ShowProgress(IWin32Window Owner, string Caption, string Msg)
		{
			lock (Sync)
			{
				ShowCount++;
				PrgValue = 0;
			}
			Ended = false;
			this.Text = Caption;
			MsgLbl.Text = Msg;
			AbortBtn.Text = "Прервать";
			ProgressBar.Value = 0;
			ShowDialog(Owner);
		}

		///<summary>Ход обмена в процентах (из потока обмена)</summary>
		public void SetProgressValue(int Value)
		{
			lock (Sync) PrgValue = Value;
			RefreshState();
		}

		///<summary>Обмен завершен с сообщением: оно остается в окне до его закрытия пользователем (из потока обмена)</summary>
		public void SetErrorMsg(string Msg)
		{
			lock (Sync)
			{
				ErrMsg = Msg;
				EndCount++;
			}
			RefreshState();
		}

		///<summary>Обмен завершен: закрыть окно (из потока обмена)</summary>
		public void FormHide()
		{
			lock (Sync)
			{
				ErrMsg = null;
				EndCount++;
			}
			RefreshState();
		}

		private void RefreshState()
		{
			try
			{
				if (IsHandleCreated)
					BeginInvoke(new MethodInvoker(ApplyState));
			}
			catch (InvalidOperationException)
			{
				// окно еще не создано или уже закрыто: состояние возьмет ProgressForm_VisibleChanged
			}
		}

		private void ApplyState()
		{
			int Value;
			bool End;
			string Msg;
			lock (Sync)
			{
				Value = PrgValue;
				End = EndCount >= ShowCount;
				Msg = ErrMsg;
			}
			if (!Visible || Ended)
				return;
			if (End)
				Value = ProgressBar.Maximum;
			ProgressBar.Value = Math.Max(ProgressBar.Minimum, Math.Min(ProgressBar.Maximum, Value));
			if (!End)
				return;
			Ended = true;
			if (Msg == null)
			{
				DialogResult = DialogResult.OK;
				return;
			}
			MsgLbl.Text = Msg;
			AbortBtn.Text = "Закрыть";
		}

		private void ProgressForm_VisibleChanged(object sender, EventArgs e)
		{
			// поток мог закончить работу до показа окна
			if (Visible)
				BeginInvoke(new MethodInvoker(ApplyState));
		}

		private void AbortBtn_Click(object sender, EventArgs e)
		{
			if (Ended)
			{
				DialogResult = DialogResult.OK;
				return;
			}
			if (MessageBox.Show(this, Constants.MsgProcessBreak, this.Text, MessageBoxButtons.YesNo) == DialogResult.Yes && !Ended)
				DialogResult = DialogResult.Abort;
		}
	}
}
