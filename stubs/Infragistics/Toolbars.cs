// Stand-in for the Infragistics WinForms control library (UltraToolbarsManager): its toolbars become a MenuStrip and
// ToolStrips inside the dock areas, written from MainForm's calls. A tool in a toolbar or menu takes its caption,
// tooltip, image and state from the manager's tool of the same key, which ToolClick hands on.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
	public enum DockedPosition { Top, Bottom, Left, Right }
	public enum MenuAnimationStyle { Default, HighlightOuterShadow }
	public enum ToolbarStyle { Default, OfficeXP }

	public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);

	public class ToolClickEventArgs : EventArgs
	{
		public ToolClickEventArgs(ToolBase tool) { Tool = tool; }
		public ToolBase Tool { get; }
	}

	public class SharedProps
	{
		public string Caption { get; set; }
		public string ToolTipText { get; set; }
		public AppearanceSet AppearancesSmall { get; } = new AppearanceSet();
		public AppearanceSet AppearancesLarge { get; } = new AppearanceSet();
	}

	public class InstanceProps
	{
		public bool IsFirstInGroup { get; set; }
	}

	public abstract class ToolBase
	{
		internal readonly List<ToolStripItem> Shown = new List<ToolStripItem>();
		protected ToolBase(string key) { Key = key; }
		public string Key { get; }
		public SharedProps SharedProps { get; } = new SharedProps();
		public InstanceProps InstanceProps { get; } = new InstanceProps();
	}

	public class ButtonTool : ToolBase
	{
		public ButtonTool(string key) : base(key) { }
	}

	/// <summary>A button that stays pressed: a click toggles Checked.</summary>
	public class StateButtonTool : ButtonTool
	{
		bool check;
		/// <summary>
		/// The option set key is ignored here, so each StateButtonTool toggles on its own. In
		/// Infragistics, state buttons that share an option set key form a group in which checking
		/// one unchecks the others.
		/// </summary>
		public StateButtonTool(string key, string optionSetKey) : base(key) { }
		public bool Checked
		{
			get { return check; }
			set
			{
				check = value;
				foreach (ToolStripItem item in Shown)
				{
					if (item is ToolStripButton b) b.Checked = value;
					if (item is ToolStripMenuItem m) m.Checked = value;
				}
			}
		}
	}

	public class PopupMenuTool : ToolBase
	{
		public PopupMenuTool(string key) : base(key) { }
		public ToolsCollection Tools { get; } = new ToolsCollection(null);
	}

	public class ToolsCollection : KeyedList<ToolBase>
	{
		readonly UltraToolbarsManager manager;
		internal ToolsCollection(UltraToolbarsManager manager) : base(t => t.Key) { this.manager = manager; }
		protected override void InsertItem(int index, ToolBase tool) { base.InsertItem(index, tool); manager?.Rebuild(); }
	}

	/// <summary>
	/// This stub never reads any of these settings, so customizing, docking limits, floating,
	/// hiding, tooltips and large images stay at the strip defaults. Infragistics applies them.
	/// </summary>
	public class ToolbarSettings
	{
		public DefaultableBoolean AllowCustomize { get; set; }
		public DefaultableBoolean AllowDockBottom { get; set; }
		public DefaultableBoolean AllowDockLeft { get; set; }
		public DefaultableBoolean AllowDockRight { get; set; }
		public DefaultableBoolean AllowDockTop { get; set; }
		public DefaultableBoolean AllowFloating { get; set; }
		public DefaultableBoolean AllowHiding { get; set; }
		public DefaultableBoolean ShowToolTips { get; set; }
		public DefaultableBoolean UseLargeImages { get; set; }
	}

	public class UltraToolbar
	{
		internal UltraToolbarsManager Manager;
		internal readonly List<ToolStripItem> Shown = new List<ToolStripItem>();
		bool visible = true;

		public UltraToolbar(string key) { Key = key; }
		public string Key { get; }
		public string Text { get; set; }
		public int DockedColumn { get; set; }
		public int DockedRow { get; set; }
		public bool IsMainMenuBar { get; set; }
		public ToolbarSettings Settings { get; } = new ToolbarSettings();
		public ToolsCollection Tools { get; } = new ToolsCollection(null);

		public bool Visible
		{
			get { return visible; }
			set { visible = value; Manager?.ShowToolbars(); }
		}
	}

	public class ToolbarsCollection : KeyedList<UltraToolbar>
	{
		readonly UltraToolbarsManager manager;
		internal ToolbarsCollection(UltraToolbarsManager manager) : base(t => t.Key) { this.manager = manager; }
		protected override void InsertItem(int index, UltraToolbar toolbar)
		{
			base.InsertItem(index, toolbar);
			toolbar.Manager = manager;
			manager.Rebuild();
		}
	}

	/// <summary>Builds the toolbars into the top dock area: one strip per DockedRow, toolbars of a row side by side by DockedColumn.</summary>
	public class UltraToolbarsManager : Component, ISupportInitialize
	{
		internal readonly List<UltraToolbarsDockArea> Areas = new List<UltraToolbarsDockArea>();
		readonly List<KeyValuePair<ToolStrip, List<UltraToolbar>>> rows = new List<KeyValuePair<ToolStrip, List<UltraToolbar>>>();
		bool initializing;

		public UltraToolbarsManager(IContainer container)
		{
			container?.Add(this);
			Toolbars = new ToolbarsCollection(this);
			Tools = new ToolsCollection(this);
		}

		public ToolbarsCollection Toolbars { get; }
		public ToolsCollection Tools { get; }
		public event ToolClickEventHandler ToolClick;

		/// <summary>
		/// This stub only stores these look and behaviour settings and never applies them to the
		/// strips. Infragistics draws the toolbars by them.
		/// </summary>
		public Appearance Appearance { get; set; }
		public Appearance DockAreaAppearance { get; set; }
		public int DesignerFlags { get; set; }
		public ContainerControl DockWithinContainer { get; set; }
		public MenuAnimationStyle MenuAnimationStyle { get; set; }
		public int ShowFullMenusDelay { get; set; }
		public DefaultableBoolean ShowMenuShadows { get; set; }
		public ToolbarStyle Style { get; set; }
		public DefaultableBoolean UseFlatMode { get; set; }
		public DefaultableBoolean UseOsThemes { get; set; }

		public void BeginInit() { initializing = true; }
		public void EndInit() { initializing = false; Rebuild(); }

		internal void Rebuild()
		{
			// This stub only ever fills a dock area at the top. Infragistics also lays out
			// toolbars docked at the bottom, left and right, and floating ones.
			UltraToolbarsDockArea area = Areas.FirstOrDefault(a => a.DockedPosition == DockedPosition.Top);
			if (initializing || area == null) return;
			foreach (var row in rows) row.Key.Dispose();
			rows.Clear();
			foreach (ToolBase tool in Tools) tool.Shown.Clear();
			foreach (var group in Toolbars.GroupBy(t => t.DockedRow).OrderBy(g => g.Key))
			{
				List<UltraToolbar> bars = group.OrderBy(t => t.DockedColumn).ToList();
				bool menu = bars.Any(t => t.IsMainMenuBar);
				ToolStrip strip = menu ? new MenuStrip() : new ToolStrip();
				strip.Dock = DockStyle.Top;
				strip.GripStyle = ToolStripGripStyle.Hidden;
				foreach (UltraToolbar bar in bars)
				{
					bar.Shown.Clear();
					foreach (ToolBase tool in bar.Tools)
					{
						if ((tool.InstanceProps.IsFirstInGroup || tool == bar.Tools[0]) && strip.Items.Count > 0)
							bar.Shown.Add(Add(strip.Items, new ToolStripSeparator()));
						bar.Shown.Add(Add(strip.Items, Make(tool, menu)));
					}
				}
				rows.Add(new KeyValuePair<ToolStrip, List<UltraToolbar>>(strip, bars));
			}
			for (int i = rows.Count - 1; i >= 0; i--) area.Controls.Add(rows[i].Key);
			ShowToolbars();
		}

		static ToolStripItem Add(ToolStripItemCollection items, ToolStripItem item)
		{
			items.Add(item);
			return item;
		}

		ToolStripItem Make(ToolBase instance, bool menu)
		{
			ToolBase tool = Tools[instance.Key] ?? instance;
			ToolStripItem item;
			if (tool is PopupMenuTool popup)
			{
				ToolStripDropDownItem drop = menu ? new ToolStripMenuItem() : (ToolStripDropDownItem)new ToolStripDropDownButton();
				foreach (ToolBase child in popup.Tools) drop.DropDownItems.Add(Make(child, true));
				item = drop;
			}
			else
			{
				item = menu ? new ToolStripMenuItem() : (ToolStripItem)new ToolStripButton();
				item.Click += (s, e) => Click(tool);
			}
			item.Text = tool.SharedProps.Caption ?? tool.Key;
			item.ToolTipText = tool.SharedProps.ToolTipText;
			item.Image = (tool.SharedProps.AppearancesSmall.Appearance.Image ?? tool.SharedProps.AppearancesLarge.Appearance.Image) as Image;
			if (!menu && item.Image != null) item.DisplayStyle = ToolStripItemDisplayStyle.Image;
			tool.Shown.Add(item);
			if (tool is StateButtonTool state) state.Checked = state.Checked;
			return item;
		}

		void Click(ToolBase tool)
		{
			if (tool is StateButtonTool state) state.Checked = !state.Checked;
			ToolClick?.Invoke(this, new ToolClickEventArgs(tool));
		}

		/// <summary>Shows the visible toolbars and sizes the top dock area to its rows.</summary>
		internal void ShowToolbars()
		{
			UltraToolbarsDockArea area = Areas.FirstOrDefault(a => a.DockedPosition == DockedPosition.Top);
			if (area == null) return;
			int height = 0;
			foreach (var row in rows)
			{
				foreach (UltraToolbar bar in row.Value)
					foreach (ToolStripItem item in bar.Shown) item.Available = bar.Visible;
				bool shown = row.Value.Any(t => t.Visible);
				row.Key.Visible = shown;
				if (shown) height += row.Key.GetPreferredSize(Size.Empty).Height;
			}
			area.Height = height;
		}
	}

	/// <summary>A panel docked to the form's side that DockedPosition names, holding the manager's toolbars.</summary>
	public class UltraToolbarsDockArea : Panel
	{
		DockedPosition position;
		UltraToolbarsManager manager;

		public DockedPosition DockedPosition
		{
			get { return position; }
			set
			{
				position = value;
				Dock = value == DockedPosition.Top ? DockStyle.Top : value == DockedPosition.Bottom ? DockStyle.Bottom
					: value == DockedPosition.Left ? DockStyle.Left : DockStyle.Right;
			}
		}

		public UltraToolbarsManager ToolbarsManager
		{
			get { return manager; }
			set
			{
				manager = value;
				value.Areas.Add(this);
				value.Rebuild();
			}
		}
	}
}
