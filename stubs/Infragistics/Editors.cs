// Stand-in for the Infragistics WinForms control library (UltraTextEditor): a TextBox, written from MainForm's calls.
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
	public class UltraTextEditor : TextBox, ISupportInitialize
	{
		public EmbeddableElementDisplayStyle DisplayStyle { get; set; }
		public DefaultableBoolean UseFlatMode { get; set; }
		public DefaultableBoolean UseOsThemes { get; set; }
		public void BeginInit() { }
		public void EndInit() { }
	}
}
