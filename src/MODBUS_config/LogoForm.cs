/*
 * Borderless, topmost, screen-centred window with the program name and a caller-supplied text; a
 * click on the panel or either label hides it and keeps the instance for reuse.
 */
using System;
using System.Windows.Forms;

namespace MODBUS_config
{
	/// <summary>
	/// Заставка программы и окно "О программе": название программы и текст (copyright, версия).
	/// Щелчок по окну скрывает его.
	/// </summary>
	public class LogoForm : Form
	{
		private System.Windows.Forms.Panel LogoPnl;
		private System.Windows.Forms.Label NameLbl;
		private System.Windows.Forms.Label TextLbl;

		public LogoForm()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.LogoPnl = new System.Windows.Forms.Panel();
			this.NameLbl = new System.Windows.Forms.Label();
			this.TextLbl = new System.Windows.Forms.Label();
			this.LogoPnl.SuspendLayout();
			this.SuspendLayout();
			// 
			// LogoPnl
			// 
			this.LogoPnl.BackColor = System.Drawing.Color.Lavender;
			this.LogoPnl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.LogoPnl.Controls.Add(this.TextLbl);
			this.LogoPnl.Controls.Add(this.NameLbl);
			this.LogoPnl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.LogoPnl.Name = "LogoPnl";
			this.LogoPnl.TabIndex = 0;
			this.LogoPnl.Click += new System.EventHandler(this.LogoForm_Click);
			// 
			// NameLbl
			// 
			this.NameLbl.Font = new System.Drawing.Font("Microsoft Sans Serif", 20F, System.Drawing.FontStyle.Bold);
			this.NameLbl.Location = new System.Drawing.Point(16, 24);
			this.NameLbl.Name = "NameLbl";
			this.NameLbl.Size = new System.Drawing.Size(384, 48);
			this.NameLbl.TabIndex = 0;
			this.NameLbl.Text = "MODBUS_config";
			this.NameLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.NameLbl.Click += new System.EventHandler(this.LogoForm_Click);
			// 
			// TextLbl
			// 
			this.TextLbl.Location = new System.Drawing.Point(16, 88);
			this.TextLbl.Name = "TextLbl";
			this.TextLbl.Size = new System.Drawing.Size(384, 64);
			this.TextLbl.TabIndex = 1;
			this.TextLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.TextLbl.Click += new System.EventHandler(this.LogoForm_Click);
			// 
			// LogoForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(420, 176);
			this.Controls.Add(this.LogoPnl);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.Name = "LogoForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "MODBUS_config";
			this.TopMost = true;
			this.LogoPnl.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Показать окно с текстом
		/// </summary>
		public void Show(string Msg)
		{
			TextLbl.Text = Msg;
			Show();
			// Lets the window paint before the caller's work continues.
			Application.DoEvents();
		}

		private void LogoForm_Click(object sender, EventArgs e)
		{
			Hide();
		}
	}
}
