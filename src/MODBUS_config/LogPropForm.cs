/*
 * A modal dialog that edits the exchange logging settings kept in static Constants fields.
 * ShowForm copies the current values into the controls and writes them back only when the dialog
 * closes with OK.
 */
using System;
using System.Windows.Forms;

namespace MODBUS_config
{
	/// <summary>
	/// Окно настройки протоколирования обмена: включение, файл протокола и его длина (Constants.EnableLOG, LOGfile, LOGLength)
	/// </summary>
	public class LogPropForm : Form
	{
		private System.Windows.Forms.CheckBox EnableLOGCheck;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox LOGfileEdit;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.NumericUpDown LOGLengthEdit;
		private System.Windows.Forms.Button OkBtn;
		private System.Windows.Forms.Button CancelBtn;

		public LogPropForm()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.EnableLOGCheck = new System.Windows.Forms.CheckBox();
			this.label1 = new System.Windows.Forms.Label();
			this.LOGfileEdit = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.LOGLengthEdit = new System.Windows.Forms.NumericUpDown();
			this.OkBtn = new System.Windows.Forms.Button();
			this.CancelBtn = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.LOGLengthEdit)).BeginInit();
			this.SuspendLayout();
			// 
			// EnableLOGCheck
			// 
			this.EnableLOGCheck.Location = new System.Drawing.Point(12, 12);
			this.EnableLOGCheck.Name = "EnableLOGCheck";
			this.EnableLOGCheck.Size = new System.Drawing.Size(368, 24);
			this.EnableLOGCheck.TabIndex = 0;
			this.EnableLOGCheck.Text = "Протоколировать обмен с приборами";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(12, 44);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(120, 20);
			this.label1.TabIndex = 1;
			this.label1.Text = "Файл протокола";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// LOGfileEdit
			// 
			this.LOGfileEdit.Location = new System.Drawing.Point(136, 44);
			this.LOGfileEdit.Name = "LOGfileEdit";
			this.LOGfileEdit.Size = new System.Drawing.Size(244, 20);
			this.LOGfileEdit.TabIndex = 2;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(12, 76);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(120, 20);
			this.label2.TabIndex = 3;
			this.label2.Text = "Длина (строк)";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// LOGLengthEdit
			// 
			this.LOGLengthEdit.Location = new System.Drawing.Point(136, 76);
			this.LOGLengthEdit.Maximum = new System.Decimal(new int[] {
																		 1000000,
																		 0,
																		 0,
																		 0});
			this.LOGLengthEdit.Minimum = new System.Decimal(new int[] {
																		 1,
																		 0,
																		 0,
																		 0});
			this.LOGLengthEdit.Name = "LOGLengthEdit";
			this.LOGLengthEdit.Size = new System.Drawing.Size(96, 20);
			this.LOGLengthEdit.TabIndex = 4;
			this.LOGLengthEdit.Value = new System.Decimal(new int[] {
																	   10000,
																	   0,
																	   0,
																	   0});
			// 
			// OkBtn
			// 
			this.OkBtn.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.OkBtn.Location = new System.Drawing.Point(204, 112);
			this.OkBtn.Name = "OkBtn";
			this.OkBtn.Size = new System.Drawing.Size(84, 24);
			this.OkBtn.TabIndex = 5;
			this.OkBtn.Text = "OK";
			// 
			// CancelBtn
			// 
			this.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.CancelBtn.Location = new System.Drawing.Point(296, 112);
			this.CancelBtn.Name = "CancelBtn";
			this.CancelBtn.Size = new System.Drawing.Size(84, 24);
			this.CancelBtn.TabIndex = 6;
			this.CancelBtn.Text = "Отмена";
			// 
			// LogPropForm
			// 
			this.AcceptButton = this.OkBtn;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.CancelBtn;
			this.ClientSize = new System.Drawing.Size(392, 148);
			this.Controls.Add(this.CancelBtn);
			this.Controls.Add(this.OkBtn);
			this.Controls.Add(this.LOGLengthEdit);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.LOGfileEdit);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.EnableLOGCheck);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "LogPropForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Протоколирование обмена";
			((System.ComponentModel.ISupportInitialize)(this.LOGLengthEdit)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		/// <summary>
		/// Показать настройки протоколирования; по OK они вступают в силу
		/// </summary>
		public void ShowForm()
		{
			EnableLOGCheck.Checked = Constants.EnableLOG;
			LOGfileEdit.Text = Constants.LOGfile;
			// Clamps the stored length into the spin box range 1 to 1000000, since NumericUpDown
			// throws when Value is out of range.
			LOGLengthEdit.Value = Math.Max(LOGLengthEdit.Minimum, Math.Min(LOGLengthEdit.Maximum, Constants.LOGLength));
			if (ShowDialog() == DialogResult.OK)
			{
				Constants.EnableLOG = EnableLOGCheck.Checked;
				Constants.LOGfile = LOGfileEdit.Text.Trim();
				Constants.LOGLength = (uint)LOGLengthEdit.Value;
			}
		}
	}
}
