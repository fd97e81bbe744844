// Stand-in for ComponentOne's C1FlexGrid (C1.Win.C1FlexGrid): a grid of typed cells on DataGridView,
// with only the members the program uses. Cells start at [0, 0] (no fixed rows or columns); a cell's
// style gives its data type, check box, drop-down list, data map with images or button editor.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
	public enum BorderStyleEnum { None, Light3D }
}

namespace C1.Win.C1FlexGrid
{
	using C1.Win.C1FlexGrid.Util.BaseControls;

	public enum AllowDraggingEnum { None }
	public enum AllowMergingEnum { None, Free }
	public enum AllowSortingEnum { None }
	public enum DrawModeEnum { Normal, OwnerDraw }
	public enum FocusRectEnum { None, Heavy }
	public enum KeyActionEnum { None }
	public enum SelectionModeEnum { Cell, Row }
	public enum ShowSortPositionEnum { None }
	public enum ShowButtonsEnum { Always }
	public enum CheckEnum { None, Checked, Unchecked }
	public enum TextAlignEnum { LeftCenter, CenterCenter }
	public enum ImageAlignEnum { CenterCenter }
	[Flags]
	public enum TreeStyleFlags { Symbols = 1, Lines = 2, Leaf = 4 }

	public class RowColEventArgs : EventArgs
	{
		public RowColEventArgs(int row, int col)
		{
			Row = row;
			Col = col;
		}
		public int Row { get; }
		public int Col { get; }
		public bool Cancel { get; set; }
	}

	public delegate void RowColEventHandler(object sender, RowColEventArgs e);

	public class CellStyle
	{
		internal CellStyle(string name) { Name = name; }
		public string Name { get; }
		public Type DataType { get; set; }
		public IDictionary DataMap { get; set; }
		public IDictionary ImageMap { get; set; }
		public string ComboList { get; set; }
		public Control Editor { get; set; }
		public TextAlignEnum TextAlign { get; set; }
		/// <summary>
		/// ImageAlign is stored but never read: OnCellPainting always centres a cell's image here,
		/// while C1FlexGrid places it as this value says.
		/// </summary>
		public ImageAlignEnum ImageAlign { get; set; }
		public Font Font { get; set; }
		public Color BackColor { get; set; }
	}

	// Styles by name; names are found regardless of case. Adding a name again gives a fresh style under it.
	public class CellStyleCollection
	{
		/// <summary>
		/// The collection starts empty, so a lookup by the name of a built-in style such as
		/// "Normal" gives null until that name is added, unlike C1FlexGrid, which comes with its
		/// built-in styles already in the collection.
		/// </summary>
		readonly Dictionary<string, CellStyle> styles = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
		public CellStyle Add(string name)
		{
			return styles[name] = new CellStyle(name);
		}
		public CellStyle this[string name]
		{
			get
			{
				CellStyle s;
				styles.TryGetValue(name, out s);
				return s;
			}
		}
	}

	public class GridTree
	{
		/// <summary>
		/// The tree style is only stored, and no outline tree is drawn here, unlike C1FlexGrid,
		/// which draws tree lines and symbols as these flags say.
		/// </summary>
		public TreeStyleFlags Style { get; set; }
	}

	public class RowCollection
	{
		readonly C1FlexGrid grid;
		internal RowCollection(C1FlexGrid grid) { this.grid = grid; }
		public int Count
		{
			get { return grid.rowCount; }
			set { grid.SetCounts(value, grid.colCount); }
		}
		public int DefaultSize
		{
			get { return grid.RowTemplate.Height; }
			set { grid.RowTemplate.Height = value; }
		}
		public int MinSize
		{
			get { return grid.RowTemplate.MinimumHeight; }
			set { grid.RowTemplate.MinimumHeight = value; }
		}
		public Row this[int index] { get { return new Row(grid.BaseRows[index]); } }
	}

	public class Row
	{
		readonly DataGridViewRow row;
		internal Row(DataGridViewRow row) { this.row = row; }
		public int Height
		{
			get { return row.Height; }
			set { row.Height = value; }
		}
		public bool AllowMerging
		{
			get { return row.Tag is bool && (bool)row.Tag; }
			set { row.Tag = value; }
		}
	}

	public class ColumnCollection
	{
		readonly C1FlexGrid grid;
		internal ColumnCollection(C1FlexGrid grid) { this.grid = grid; }
		public int Count
		{
			get { return grid.colCount; }
			set { grid.SetCounts(grid.rowCount, value); }
		}
		public Column this[int index] { get { return new Column(grid.Columns[index]); } }
	}

	public class Column
	{
		readonly DataGridViewColumn col;
		internal Column(DataGridViewColumn col) { this.col = col; }
		public int Width
		{
			get { return col.Width; }
			set { col.Width = Math.Max(value, col.MinimumWidth); }
		}
		public object UserData
		{
			get { return col.Tag; }
			set { col.Tag = value; }
		}
	}

	public class C1FlexGrid : DataGridView
	{
		enum Kind { Text, Check, Button, List }

		// An entry of a drop-down list: the value it puts in the cell, its text and image.
		class Choice
		{
			public object Value;
			public string Text;
			public Image Image;
			public override string ToString() { return Text; }
		}

		class EditBox : TextBox
		{
			protected override bool IsInputKey(Keys keyData)
			{
				return keyData == Keys.Enter || keyData == Keys.Escape || base.IsInputKey(keyData);
			}
		}

		internal int rowCount, colCount;
		Control editor;
		int editRow, editCol;
		bool picked;
		SelectionModeEnum selectionMode;
		BorderStyleEnum borderStyle;

		public C1FlexGrid()
		{
			Rows = new RowCollection(this);
			Cols = new ColumnCollection(this);
			AllowUserToAddRows = false;
			AllowUserToDeleteRows = false;
			AllowUserToResizeRows = false;
			RowHeadersVisible = false;
			ColumnHeadersVisible = false;
			ReadOnly = true;
			EditMode = DataGridViewEditMode.EditProgrammatically;
			MultiSelect = false;
			SelectionMode = SelectionModeEnum.Cell;
		}

		public event RowColEventHandler BeforeEdit;
		public event RowColEventHandler AfterEdit;

		public new RowCollection Rows { get; }
		public ColumnCollection Cols { get; }
		public CellStyleCollection Styles { get; } = new CellStyleCollection();
		public GridTree Tree { get; } = new GridTree();
		/// <summary>
		/// These settings are only stored and change nothing here, while C1FlexGrid acts on each
		/// one; with DrawMode set to OwnerDraw, for example, it raises OwnerDrawCell for cells, and
		/// no such event exists here.
		/// </summary>
		public ShowButtonsEnum ShowButtons { get; set; }
		public AllowDraggingEnum AllowDragging { get; set; }
		public AllowMergingEnum AllowMerging { get; set; }
		public AllowSortingEnum AllowSorting { get; set; }
		public DrawModeEnum DrawMode { get; set; }
		public FocusRectEnum FocusRect { get; set; }
		public KeyActionEnum KeyActionEnter { get; set; }
		public ShowSortPositionEnum ShowSortPosition { get; set; }
		public bool ShowCellLabels { get; set; }
		/// <summary>
		/// ColumnInfo and StyleInfo are only stored, while C1FlexGrid applies the saved column and
		/// style layout held in them when they are set.
		/// </summary>
		public string ColumnInfo { get; set; }
		public string StyleInfo { get; set; }

		internal DataGridViewRowCollection BaseRows { get { return base.Rows; } }

		public new BorderStyleEnum BorderStyle
		{
			get { return borderStyle; }
			set
			{
				borderStyle = value;
				base.BorderStyle = value == BorderStyleEnum.None ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.Fixed3D;
			}
		}

		public new SelectionModeEnum SelectionMode
		{
			get { return selectionMode; }
			set
			{
				selectionMode = value;
				base.SelectionMode = value == SelectionModeEnum.Row ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.CellSelect;
			}
		}

		public new Color BackColor
		{
			get { return BackgroundColor; }
			set
			{
				BackgroundColor = value;
				DefaultCellStyle.BackColor = value;
			}
		}

		public new object this[int row, int col]
		{
			get { return GetData(row, col); }
			set { SetData(row, col, value); }
		}

		public object GetData(int row, int col)
		{
			return base.Rows[row].Cells[col].Value;
		}

		/// <summary>
		/// The value is stored as given, with no conversion to the cell style's DataType and no
		/// result, while C1FlexGrid's SetData converts it to the column's data type by default and
		/// returns whether that succeeded.
		/// </summary>
		public void SetData(int row, int col, object value)
		{
			base.Rows[row].Cells[col].Value = value;
		}

		// Empties every cell of its data and style; the counts of rows and columns stay.
		public void Clear()
		{
			CloseEditor(false);
			base.Rows.Clear();
			SetCounts(rowCount, colCount);
		}

		internal void SetCounts(int rows, int cols)
		{
			CloseEditor(false);
			rowCount = rows;
			colCount = cols;
			if (cols == 0)
			{
				base.Rows.Clear();
				ColumnCount = 0;
				return;
			}
			ColumnCount = cols;
			foreach (DataGridViewColumn c in Columns)
				c.SortMode = DataGridViewColumnSortMode.NotSortable;
			RowCount = rows;
		}

		public void SetCellStyle(int row, int col, string styleName)
		{
			SetCellStyle(row, col, Styles[styleName]);
		}

		public void SetCellStyle(int row, int col, CellStyle style)
		{
			DataGridViewCell cell = base.Rows[row].Cells[col];
			cell.Tag = style;
			DataGridViewCellStyle look = new DataGridViewCellStyle();
			if (style != null)
			{
				look.Alignment = style.TextAlign == TextAlignEnum.CenterCenter ? DataGridViewContentAlignment.MiddleCenter : DataGridViewContentAlignment.MiddleLeft;
				look.Font = style.Font;
				look.BackColor = style.BackColor;
			}
			cell.Style = look;
		}

		public void SetCellCheck(int row, int col, CheckEnum check)
		{
			SetData(row, col, check == CheckEnum.None ? null : (object)(check == CheckEnum.Checked));
		}

		public CheckEnum GetCellCheck(int row, int col)
		{
			object v = GetData(row, col);
			if (!(v is bool))
				return CheckEnum.None;
			return (bool)v ? CheckEnum.Checked : CheckEnum.Unchecked;
		}

		CellStyle StyleAt(int row, int col)
		{
			return base.Rows[row].Cells[col].Tag as CellStyle;
		}

		Kind KindOf(int row, int col)
		{
			CellStyle s = StyleAt(row, col);
			if (s != null && s.Editor != null)
				return Kind.Button;
			if (s != null && s.DataType == typeof(bool) || GetData(row, col) is bool)
				return Kind.Check;
			if (s != null && (!string.IsNullOrEmpty(s.ComboList) || s.DataMap != null))
				return Kind.List;
			return Kind.Text;
		}

		string TextAt(int row, int col)
		{
			object v = GetData(row, col);
			CellStyle s = StyleAt(row, col);
			if (s != null && s.DataMap != null && v != null && s.DataMap.Contains(v))
				v = s.DataMap[v];
			return Convert.ToString(v, CultureInfo.CurrentCulture) ?? "";
		}

		protected override void OnCellFormatting(DataGridViewCellFormattingEventArgs e)
		{
			base.OnCellFormatting(e);
			if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
			{
				e.Value = TextAt(e.RowIndex, e.ColumnIndex);
				e.FormattingApplied = true;
			}
		}

		// Draws every cell (Mono leaves out text taller than its row): check boxes, buttons, drop-down cells
		// and cells merged with equal neighbours of their row.
		protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
		{
			base.OnCellPainting(e);
			int r = e.RowIndex, c = e.ColumnIndex;
			if (r < 0 || c < 0 || e.Handled)
				return;
			Kind kind = KindOf(r, c);
			string text = TextAt(r, c);
			Rectangle span = e.CellBounds;
			bool lastOfSpan = true;
			if (kind == Kind.Text)
			{
				int c0 = c, c1 = c;
				if (AllowMerging != AllowMergingEnum.None && Rows[r].AllowMerging && text != "")
				{
					while (c0 > 0 && KindOf(r, c0 - 1) == Kind.Text && TextAt(r, c0 - 1) == text)
						span.X -= Columns[--c0].Width;
					while (c1 < colCount - 1 && KindOf(r, c1 + 1) == Kind.Text && TextAt(r, c1 + 1) == text)
						span.Width += Columns[++c1].Width;
				}
				span.Width += e.CellBounds.X - span.X;
				lastOfSpan = c == c1;
			}
			Graphics g = e.Graphics;
			Region clip = g.Clip;
			g.SetClip(e.CellBounds);
			bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
			using (Brush back = new SolidBrush(selected ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor))
				g.FillRectangle(back, e.CellBounds);
			Rectangle box = span;
			box.Inflate(-1, -1);
			switch (kind)
			{
				case Kind.Check:
					Rectangle check = new Rectangle(box.X + (box.Width - 13) / 2, box.Y + (box.Height - 13) / 2, 13, 13);
					ControlPaint.DrawCheckBox(g, check, GetCellCheck(r, c) == CheckEnum.Checked ? ButtonState.Checked : ButtonState.Normal);
					text = "";
					break;
				case Kind.Button:
					ControlPaint.DrawButton(g, box, ButtonState.Normal);
					break;
				case Kind.List:
					int w = Math.Min(16, box.Width);
					ControlPaint.DrawComboButton(g, new Rectangle(box.Right - w, box.Y, w, box.Height), ButtonState.Normal);
					box.Width -= w;
					CellStyle s = StyleAt(r, c);
					object v = GetData(r, c);
					Image image = s.ImageMap != null && v != null ? s.ImageMap[v] as Image : null;
					if (image != null)
						g.DrawImage(image, box.X + (box.Width - image.Width) / 2, box.Y + (box.Height - image.Height) / 2, image.Width, image.Height);
					break;
			}
			Color fore = selected && kind != Kind.Button ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor;
			TextFormatFlags flags = TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis |
				(e.CellStyle.Alignment == DataGridViewContentAlignment.MiddleCenter || kind == Kind.Button ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left);
			TextRenderer.DrawText(g, text, e.CellStyle.Font, box, fore, flags);
			using (Pen grid = new Pen(GridColor))
			{
				g.DrawLine(grid, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1);
				if (lastOfSpan)
					g.DrawLine(grid, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1);
			}
			g.Clip = clip;
			e.Handled = true;
		}

		protected override void OnCellMouseClick(DataGridViewCellMouseEventArgs e)
		{
			base.OnCellMouseClick(e);
			if (e.Button == MouseButtons.Left && e.RowIndex >= 0 && e.ColumnIndex >= 0 && KindOf(e.RowIndex, e.ColumnIndex) != Kind.Text)
				StartEdit(e.RowIndex, e.ColumnIndex, null);
		}

		protected override void OnCellDoubleClick(DataGridViewCellEventArgs e)
		{
			base.OnCellDoubleClick(e);
			if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && KindOf(e.RowIndex, e.ColumnIndex) == Kind.Text)
				StartEdit(e.RowIndex, e.ColumnIndex, null);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			DataGridViewCell cell = CurrentCell;
			if (editor == null && cell != null && (e.KeyCode == Keys.F2 || e.KeyCode == Keys.Space && KindOf(cell.RowIndex, cell.ColumnIndex) != Kind.Text))
			{
				StartEdit(cell.RowIndex, cell.ColumnIndex, null);
				e.Handled = e.SuppressKeyPress = true;
				return;
			}
			base.OnKeyDown(e);
		}

		// The KeyPress event comes first; a key its handlers leave unhandled starts editing the current cell.
		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
			DataGridViewCell cell = CurrentCell;
			if (!e.Handled && editor == null && cell != null && !char.IsControl(e.KeyChar))
			{
				Kind kind = KindOf(cell.RowIndex, cell.ColumnIndex);
				if (kind == Kind.Text || kind == Kind.List)
					StartEdit(cell.RowIndex, cell.ColumnIndex, e.KeyChar.ToString());
				e.Handled = true;
			}
		}

		protected override void OnScroll(ScrollEventArgs e)
		{
			CloseEditor(true);
			base.OnScroll(e);
		}

		void Raise(RowColEventHandler handler, RowColEventArgs e)
		{
			if (handler != null)
				handler(this, e);
		}

		// BeforeEdit may cancel; a check cell flips and a button cell clicks its editor at once,
		// other cells get a text box or a drop-down list over them, and AfterEdit follows the change.
		void StartEdit(int row, int col, string typed)
		{
			if (editor != null)
				return;
			RowColEventArgs before = new RowColEventArgs(row, col);
			Raise(BeforeEdit, before);
			if (before.Cancel)
				return;
			CurrentCell = base.Rows[row].Cells[col];
			CellStyle s = StyleAt(row, col);
			switch (KindOf(row, col))
			{
				case Kind.Check:
					SetCellCheck(row, col, GetCellCheck(row, col) == CheckEnum.Checked ? CheckEnum.Unchecked : CheckEnum.Checked);
					Raise(AfterEdit, new RowColEventArgs(row, col));
					return;
				case Kind.Button:
					Button button = s.Editor as Button;
					if (button != null)
						button.PerformClick();
					Raise(AfterEdit, new RowColEventArgs(row, col));
					return;
			}
			editRow = row;
			editCol = col;
			Rectangle bounds = GetCellDisplayRectangle(col, row, false);
			Font font = s != null && s.Font != null ? s.Font : Font;
			if (KindOf(row, col) == Kind.List)
			{
				ComboBox list = new ComboBox();
				list.DropDownStyle = ComboBoxStyle.DropDownList;
				list.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
				list.Font = font;
				object value = GetData(row, col);
				foreach (Choice choice in Choices(s))
				{
					list.Items.Add(choice);
					if (Equals(choice.Value, value))
						list.SelectedItem = choice;
					if (choice.Image != null)
						list.ItemHeight = Math.Max(list.ItemHeight, choice.Image.Height + 2);
				}
				list.DrawItem += List_DrawItem;
				list.SelectionChangeCommitted += (o, a) => picked = true;
				list.DropDownClosed += (o, a) => BeginInvoke((Action)(() => CloseEditor(picked)));
				picked = false;
				editor = list;
			}
			else
			{
				EditBox box = new EditBox();
				box.BorderStyle = System.Windows.Forms.BorderStyle.None;
				box.Font = font;
				box.TextAlign = s != null && s.TextAlign == TextAlignEnum.CenterCenter ? HorizontalAlignment.Center : HorizontalAlignment.Left;
				box.Text = typed ?? TextAt(row, col);
				box.KeyDown += Box_KeyDown;
				box.Leave += (o, a) => CloseEditor(true);
				editor = box;
			}
			editor.Bounds = new Rectangle(bounds.X + 1, bounds.Y + 1, bounds.Width - 2, bounds.Height - 2);
			Controls.Add(editor);
			editor.Focus();
			if (editor is EditBox)
			{
				EditBox box = (EditBox)editor;
				if (typed == null)
					box.SelectAll();
				else
					box.Select(box.Text.Length, 0);
			}
			else
				((ComboBox)editor).DroppedDown = true;
		}

		// The entries of a drop-down cell: its ComboList ("a|b|c|"), or its DataMap keys with their texts and images.
		static List<Choice> Choices(CellStyle s)
		{
			List<Choice> choices = new List<Choice>();
			if (!string.IsNullOrEmpty(s.ComboList))
			{
				foreach (string item in s.ComboList.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries))
					choices.Add(new Choice { Value = item, Text = item });
				return choices;
			}
			ArrayList keys = new ArrayList(s.DataMap.Keys);
			keys.Sort();
			foreach (object key in keys)
				choices.Add(new Choice
				{
					Value = s.DataType != null ? Convert.ChangeType(key, s.DataType) : key,
					Text = Convert.ToString(s.DataMap[key]),
					Image = s.ImageMap != null ? s.ImageMap[key] as Image : null
				});
			return choices;
		}

		void List_DrawItem(object sender, DrawItemEventArgs e)
		{
			e.DrawBackground();
			if (e.Index >= 0)
			{
				Choice choice = (Choice)((ComboBox)sender).Items[e.Index];
				Rectangle r = e.Bounds;
				if (choice.Image != null)
				{
					e.Graphics.DrawImage(choice.Image, r.X + 2, r.Y + (r.Height - choice.Image.Height) / 2, choice.Image.Width, choice.Image.Height);
					r.X += choice.Image.Width + 4;
					r.Width -= choice.Image.Width + 4;
				}
				TextRenderer.DrawText(e.Graphics, choice.Text, e.Font, r, e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
			}
			e.DrawFocusRectangle();
		}

		void Box_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Escape)
			{
				CloseEditor(e.KeyCode == Keys.Enter);
				e.Handled = e.SuppressKeyPress = true;
			}
		}

		// Takes the edited value as the cell's data type; text that is no value of that type leaves the cell as it was.
		void CloseEditor(bool commit)
		{
			Control ed = editor;
			if (ed == null)
				return;
			editor = null;
			object value = null;
			bool ok = false;
			if (commit)
			{
				ComboBox list = ed as ComboBox;
				if (list != null)
				{
					ok = list.SelectedItem != null;
					if (ok)
						value = ((Choice)list.SelectedItem).Value;
				}
				else
				{
					CellStyle s = StyleAt(editRow, editCol);
					object old = GetData(editRow, editCol);
					Type type = s != null && s.DataType != null ? s.DataType : old != null ? old.GetType() : typeof(string);
					ok = TryParse(ed.Text, type, out value);
				}
			}
			Controls.Remove(ed);
			BeginInvoke((Action)ed.Dispose);
			Focus();
			if (ok)
			{
				SetData(editRow, editCol, value);
				Raise(AfterEdit, new RowColEventArgs(editRow, editCol));
			}
		}

		static bool TryParse(string text, Type type, out object value)
		{
			value = text;
			if (type == typeof(string))
				return true;
			TypeConverter converter = TypeDescriptor.GetConverter(type);
			foreach (CultureInfo culture in new[] { CultureInfo.CurrentCulture, CultureInfo.InvariantCulture })
			{
				try
				{
					value = converter.ConvertFromString(null, culture, text.Trim());
					return true;
				}
				catch (Exception) { }
			}
			return false;
		}
	}
}
