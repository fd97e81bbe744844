// Stand-in for the Infragistics WinForms control library (UltraExplorerBar): a TreeView whose root nodes are the
// groups and whose child nodes are the items, written from MainForm's calls.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinExplorerBar
{
	/// <summary>
	/// Mimics the explorer bar on a TreeView. Each group and item owns a TreeNode whose Tag points
	/// back to it, and the keyed collections insert and remove those nodes as their lists change. A
	/// left click on a node toggles a group, or checks an item unless ItemCheckStateChanging
	/// cancels. Checking an item bolds and colours it and unchecks the other items of the bar.
	/// </summary>
	public enum ItemHotTrackStyle { Default, HighlightEntireItem, Underline }
	public enum ItemDragStyle { Default, Allow }
	public enum UltraExplorerBarStyle { Default, Toolbox }

	public delegate void ItemCheckStateChangingEventHandler(object sender, CancelableItemEventArgs e);

	public class CancelableItemEventArgs : CancelEventArgs
	{
		public CancelableItemEventArgs(UltraExplorerBarItem item) { Item = item; }
		public UltraExplorerBarItem Item { get; }
	}

	public class UltraExplorerBarItemSettings
	{
		public DefaultableBoolean HotTracking { get; set; }
		public ItemHotTrackStyle HotTrackStyle { get; set; }
		public UIElementBorderStyle HotTrackBorderStyle { get; set; }
		public DefaultableBoolean UseDefaultImage { get; set; }
		public ItemDragStyle AllowDragCopy { get; set; }
		public ItemDragStyle AllowDragMove { get; set; }
		public AppearanceSet AppearancesSmall { get; } = new AppearanceSet();
	}

	public class UltraExplorerBarGroupSettings
	{
		public DefaultableBoolean AllowDrag { get; set; }
		public DefaultableBoolean ShowToolTips { get; set; }
		public AppearanceSet AppearancesSmall { get; } = new AppearanceSet();
	}

	public class UltraExplorerBarItem
	{
		static readonly Font bold = new Font(Control.DefaultFont, FontStyle.Bold);
		internal readonly TreeNode Node = new TreeNode();
		bool check;

		public UltraExplorerBarItem()
		{
			Node.Tag = this;
			Settings.AppearancesSmall.Appearance.Changed += (s, e) => Show();
		}

		public string Key { get; set; }
		public object Tag { get; set; }
		public UltraExplorerBarItemSettings Settings { get; } = new UltraExplorerBarItemSettings();
		public string Text { get { return Node.Text; } set { Node.Text = value; } }

		/// <summary>The checked item is the one shown as chosen; checking one unchecks the others of the bar.</summary>
		public bool Checked
		{
			get { return check; }
			set
			{
				check = value;
				UltraExplorerBar bar = Node.TreeView as UltraExplorerBar;
				if (value && bar != null)
					foreach (UltraExplorerBarGroup g in bar.Groups)
						foreach (UltraExplorerBarItem it in g.Items)
							if (it != this && it.check) { it.check = false; it.Show(); }
				Show();
			}
		}

		internal void Show()
		{
			Node.NodeFont = check ? bold : null;
			Node.BackColor = check ? Color.FromArgb(255, 192, 128) : Color.Empty;
			if (Settings.AppearancesSmall.Appearance.Image is int index)
				Node.ImageIndex = Node.SelectedImageIndex = index;
		}
	}

	public class UltraExplorerBarItemsCollection : KeyedList<UltraExplorerBarItem>
	{
		readonly UltraExplorerBarGroup group;
		internal UltraExplorerBarItemsCollection(UltraExplorerBarGroup group) : base(i => i.Key) { this.group = group; }

		public UltraExplorerBarItem Add(string key, string text)
		{
			UltraExplorerBarItem item = new UltraExplorerBarItem { Key = key, Text = text };
			Add(item);
			return item;
		}

		protected override void InsertItem(int index, UltraExplorerBarItem item)
		{
			base.InsertItem(index, item);
			group.Node.Nodes.Insert(index, item.Node);
			item.Show();
			group.Expanded = group.Expanded;
		}

		protected override void RemoveItem(int index)
		{
			this[index].Node.Remove();
			base.RemoveItem(index);
		}

		protected override void ClearItems()
		{
			group.Node.Nodes.Clear();
			base.ClearItems();
		}
	}

	public class UltraExplorerBarGroup
	{
		internal readonly TreeNode Node = new TreeNode();
		internal bool expanded = true;

		public UltraExplorerBarGroup()
		{
			Node.Tag = this;
			Items = new UltraExplorerBarItemsCollection(this);
		}

		public string Key { get; set; }
		public string Text { get { return Node.Text; } set { Node.Text = value; } }
		public string ToolTipText { get { return Node.ToolTipText; } set { Node.ToolTipText = value; } }
		public UltraExplorerBarItemsCollection Items { get; }
		public UltraExplorerBarItemSettings ItemSettings { get; } = new UltraExplorerBarItemSettings();
		public UltraExplorerBarGroupSettings Settings { get; } = new UltraExplorerBarGroupSettings();

		public bool Expanded
		{
			get { return expanded; }
			set
			{
				expanded = value;
				if (value) Node.Expand(); else Node.Collapse();
			}
		}
	}

	public class UltraExplorerBarGroupsCollection : KeyedList<UltraExplorerBarGroup>
	{
		readonly UltraExplorerBar bar;
		internal UltraExplorerBarGroupsCollection(UltraExplorerBar bar) : base(g => g.Key) { this.bar = bar; }

		public UltraExplorerBarGroup Add(string key, string text)
		{
			UltraExplorerBarGroup group = new UltraExplorerBarGroup { Key = key, Text = text };
			Add(group);
			return group;
		}

		protected override void InsertItem(int index, UltraExplorerBarGroup group)
		{
			base.InsertItem(index, group);
			bar.Nodes.Insert(index, group.Node);
			group.Expanded = group.Expanded;
		}

		protected override void RemoveItem(int index)
		{
			this[index].Node.Remove();
			base.RemoveItem(index);
		}

		protected override void ClearItems()
		{
			bar.Nodes.Clear();
			base.ClearItems();
		}
	}

	/// <summary>Groups open and close with a click on their header; a click on an item raises ItemCheckStateChanging and checks it.</summary>
	public class UltraExplorerBar : TreeView, ISupportInitialize
	{
		public UltraExplorerBar()
		{
			Groups = new UltraExplorerBarGroupsCollection(this);
			ShowNodeToolTips = true;
			ShowLines = false;
			ShowPlusMinus = false;
			ShowRootLines = false;
			FullRowSelect = true;
			HideSelection = false;
		}

		public UltraExplorerBarGroupsCollection Groups { get; }
		public UltraExplorerBarItemSettings ItemSettings { get; } = new UltraExplorerBarItemSettings();
		public UltraExplorerBarGroupSettings GroupSettings { get; } = new UltraExplorerBarGroupSettings();
		public ImageList ImageListSmall { get { return ImageList; } set { ImageList = value; } }
		public event ItemCheckStateChangingEventHandler ItemCheckStateChanging;

		/// <summary>
		/// AcceptsFocus, Appearance, BorderStyle, the spacings, Style and UseFlatMode are only
		/// stored here, so unlike the Infragistics control they change nothing on screen.
		/// </summary>
		public DefaultableBoolean AcceptsFocus { get; set; }
		public Appearance Appearance { get; set; }
		public new UIElementBorderStyle BorderStyle { get; set; }
		public int ColumnSpacing { get; set; }
		public int GroupSpacing { get; set; }
		public bool ShowDefaultContextMenu { get; set; }
		public UltraExplorerBarStyle Style { get; set; }
		public DefaultableBoolean UseFlatMode { get; set; }

		public void BeginInit() { }
		public void EndInit() { }

		protected override void OnNodeMouseClick(TreeNodeMouseClickEventArgs e)
		{
			base.OnNodeMouseClick(e);
			if (e.Button != MouseButtons.Left) return;
			if (e.Node.Tag is UltraExplorerBarGroup group)
				group.Expanded = !group.Expanded;
			else if (e.Node.Tag is UltraExplorerBarItem item)
			{
				CancelableItemEventArgs args = new CancelableItemEventArgs(item);
				ItemCheckStateChanging?.Invoke(this, args);
				if (!args.Cancel) item.Checked = true;
			}
		}

		protected override void OnAfterExpand(TreeViewEventArgs e)
		{
			base.OnAfterExpand(e);
			if (e.Node.Tag is UltraExplorerBarGroup group) group.expanded = true;
		}

		protected override void OnAfterCollapse(TreeViewEventArgs e)
		{
			base.OnAfterCollapse(e);
			if (e.Node.Tag is UltraExplorerBarGroup group) group.expanded = false;
		}
	}
}
