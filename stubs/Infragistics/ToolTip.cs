// Stand-in for the Infragistics WinForms control library (UltraToolTipManager): a ToolTip, written from MainForm's calls.
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolTip
{
	public class UltraToolTipInfo
	{
		public UltraToolTipInfo(string toolTipText, ToolTipImage image, string title, DefaultableBoolean enabled)
		{
			ToolTipText = toolTipText;
		}
		public string ToolTipText { get; set; }
	}

	public class UltraToolTipManager : ToolTip
	{
		public UltraToolTipManager(IContainer container) : base(container) { }
		public Control ContainingControl { get; set; }
		public void SetUltraToolTip(Control control, UltraToolTipInfo info)
		{
			SetToolTip(control, info?.ToolTipText);
		}
	}
}
