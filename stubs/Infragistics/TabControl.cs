// Stand-in for the Infragistics WinForms control library (UltraTabControl, UltraTabStripControl): TabControls,
// written from MainForm's calls. A tab can be hidden (its page leaves the TabControl); a strip's tabs share one page.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabs
{
	/// <summary>
	/// Mimics the tab controls on a WinForms TabControl, with each UltraTab owning a TabPage. Any
	/// change to the tab list or to a tab's Visible makes SyncPages rebuild TabPages from the
	/// visible tabs, keeping the selection. Sync then moves the shared page, filled with
	/// SharedControls, into the selected page. It raises SelectedTabChanged only when the selected
	/// tab differs from the last one raised.
	/// </summary>
	public enum TabOrientation { Default, TopLeft, LeftTop }
}

namespace Infragistics.Win.UltraWinTabControl
{
	public enum ViewStyle { Default, VisualStudio2005 }

	public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

	public class SelectedTabChangedEventArgs : EventArgs
	{
		public SelectedTabChangedEventArgs(UltraTab tab) { Tab = tab; }
		public UltraTab Tab { get; }
	}

	/// <summary>The page a tab shows.</summary>
	public class UltraTabPageControl : TabPage { }

	/// <summary>The page whose controls every tab shows.</summary>
	public class UltraTabSharedControlsPage : Panel { }

	public class UltraTab
	{
		internal UltraTabControlBase Owner;
		UltraTabPageControl page;
		string text;
		bool visible = true;

		public UltraTab() { }
		public UltraTab(bool flag) { }

		public string Key { get; set; }
		public object Tag { get; set; }
		public DefaultableBoolean AllowMoving { get; set; }

		public string Text
		{
			get { return text; }
			set { text = value; if (page != null) page.Text = value; }
		}

		public UltraTabPageControl TabPage
		{
			get { return page ?? (TabPage = new UltraTabPageControl()); }
			set { page = value; if (page != null) page.Text = text; }
		}

		public bool Visible
		{
			get { return visible; }
			set { visible = value; Owner?.SyncPages(); }
		}

		public bool Selected
		{
			get { return Owner != null && Owner.SelectedTab == this; }
			set { if (value && Owner != null) Owner.SelectedTab = this; }
		}

		public int Index { get { return Owner == null ? -1 : Owner.Tabs.IndexOf(this); } }
	}

	public class UltraTabsCollection : KeyedList<UltraTab>
	{
		readonly UltraTabControlBase owner;
		internal UltraTabsCollection(UltraTabControlBase owner) : base(t => t.Key) { this.owner = owner; }

		public UltraTab Add(string key, string text)
		{
			UltraTab tab = new UltraTab { Key = key, Text = text };
			Add(tab);
			return tab;
		}

		protected override void InsertItem(int index, UltraTab tab)
		{
			base.InsertItem(index, tab);
			tab.Owner = owner;
			owner.SyncPages();
		}

		protected override void RemoveItem(int index)
		{
			this[index].Owner = null;
			base.RemoveItem(index);
			owner.SyncPages();
		}

		protected override void ClearItems()
		{
			foreach (UltraTab tab in this) tab.Owner = null;
			base.ClearItems();
			owner.SyncPages();
		}
	}

	/// <summary>A TabControl that shows the pages of its visible tabs and moves the shared page into the selected one.</summary>
	public abstract class UltraTabControlBase : TabControl, ISupportInitialize
	{
		internal readonly List<Control> Shared = new List<Control>();
		bool rebuilding;
		UltraTab last;

		protected UltraTabControlBase() { Tabs = new UltraTabsCollection(this); }

		public UltraTabsCollection Tabs { get; }
		public UltraTabSharedControlsPage SharedControlsPage { get; set; }
		/// <summary>
		/// SelectedTabAppearance and ViewStyle are only stored here, so unlike the Infragistics
		/// control they leave the look unchanged.
		/// </summary>
		public Appearance SelectedTabAppearance { get; set; }
		public ViewStyle ViewStyle { get; set; }
		public event SelectedTabChangedEventHandler SelectedTabChanged;

		public new UltraTab SelectedTab
		{
			get { return Current(); }
			set
			{
				if (value != null && value.Owner == this && TabPages.Contains(value.TabPage))
					base.SelectedTab = value.TabPage;
				Sync();
			}
		}

		public void BeginInit() { }
		public void EndInit() { }

		UltraTab Current()
		{
			TabPage page = base.SelectedTab;
			return page == null ? null : Tabs.FirstOrDefault(t => t.TabPage == page);
		}

		internal void SyncPages()
		{
			List<TabPage> want = Tabs.Where(t => t.Visible).Select(t => (TabPage)t.TabPage).ToList();
			if (!want.SequenceEqual(TabPages.Cast<TabPage>()))
			{
				UltraTab keep = Current();
				rebuilding = true;
				try
				{
					TabPages.Clear();
					foreach (TabPage page in want) TabPages.Add(page);
					if (keep != null && want.Contains(keep.TabPage)) base.SelectedTab = keep.TabPage;
				}
				finally { rebuilding = false; }
			}
			Sync();
		}

		/// <summary>Raises SelectedTabChanged when another tab has become the selected one.</summary>
		void Sync()
		{
			if (rebuilding) return;
			if (base.SelectedTab == null && TabPages.Count > 0) base.SelectedIndex = 0;
			UltraTab cur = Current();
			UltraTabSharedControlsPage shared = SharedControlsPage;
			if (cur != null && shared != null)
			{
				foreach (Control c in Shared)
					if (c.Parent != shared) shared.Controls.Add(c);
				if (shared.Controls.Count > 0 && shared.Parent != cur.TabPage)
				{
					shared.Dock = DockStyle.Fill;
					cur.TabPage.Controls.Add(shared);
					shared.SendToBack();
				}
			}
			if (cur == last) return;
			last = cur;
			if (cur != null) SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(cur));
		}

		protected override void OnSelectedIndexChanged(EventArgs e)
		{
			base.OnSelectedIndexChanged(e);
			Sync();
		}

		protected override Control.ControlCollection CreateControlsInstance() { return new PageCollection(this); }

		/// <summary>Pages come and go with the tabs; the shared page lives inside the selected page.</summary>
		class PageCollection : TabControl.ControlCollection
		{
			readonly UltraTabControlBase owner;
			public PageCollection(UltraTabControlBase owner) : base(owner) { this.owner = owner; }
			public override void Add(Control value)
			{
				if (value is UltraTabSharedControlsPage || (value is UltraTabPageControl && !owner.rebuilding)) return;
				base.Add(value);
			}
		}
	}

	public class UltraTabControl : UltraTabControlBase
	{
		Infragistics.Win.UltraWinTabs.TabOrientation orientation;

		public Infragistics.Win.UltraWinTabs.TabOrientation TabOrientation
		{
			get { return orientation; }
			set
			{
				orientation = value;
				Alignment = value == Infragistics.Win.UltraWinTabs.TabOrientation.LeftTop ? TabAlignment.Left : TabAlignment.Top;
			}
		}
		/// <summary>
		/// These three are only stored here, so unlike the Infragistics control they change nothing
		/// on screen.
		/// </summary>
		public DefaultableInteger SpaceAfterTabs { get; set; }
		public DefaultableInteger SpaceBeforeTabs { get; set; }
		public DefaultableBoolean UseHotTracking { get; set; }
	}

	/// <summary>A strip of tabs over one page that holds the SharedControls.</summary>
	public class UltraTabStripControl : UltraTabControlBase
	{
		public List<Control> SharedControls { get { return Shared; } }
	}
}
