// Stand-in for the Infragistics WinForms control library (UltraButton): a Button, written from MainForm's calls.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
	public class UltraButton : Button
	{
		Appearance appearance;

		public UltraButton()
		{
			ImageAlign = ContentAlignment.MiddleLeft;
			TextImageRelation = TextImageRelation.ImageBeforeText;
		}

		/// <summary>The current look; its Image is shown beside the text.</summary>
		public Appearance Appearance
		{
			get { return appearance; }
			set { appearance = value; Image = value?.Image as Image; }
		}

		/// <summary>Named looks to switch to, e.g. Appearances["StopAppearance"].</summary>
		public AppearancesCollection Appearances { get; } = new AppearancesCollection();

		public bool AcceptsFocus
		{
			get { return GetStyle(ControlStyles.Selectable); }
			set { SetStyle(ControlStyles.Selectable, value); }
		}
	}
}
