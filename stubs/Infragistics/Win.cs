// Stand-in for the Infragistics WinForms control library (Infragistics.Win): written from MainForm's calls,
// not the maker's code. Look-only settings are kept as plain properties and ignored.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;

namespace Infragistics.Win
{
	public enum DefaultableBoolean { Default, True, False }
	public enum EmbeddableElementDisplayStyle { Default, VisualStudio2005 }
	public enum UIElementBorderStyle { Default, Inset }
	public enum GradientStyle { Default, Vertical }
	public enum GradientAlignment { Default, Form }
	public enum ToolTipImage { Default }

	public class DefaultableInteger
	{
		public DefaultableInteger(int value) { Value = value; }
		public int Value { get; }
	}

	public class FontData
	{
		public string BoldAsString { get; set; }
		public string ItalicAsString { get; set; }
		public string StrikeoutAsString { get; set; }
		public string UnderlineAsString { get; set; }
	}

	/// <summary>Look of an element; Image (a picture or an index into the owner's image list) is the part that is used.</summary>
	public class Appearance
	{
		object image;
		public Appearance() { }
		public Appearance(string key, int id) { Key = key; }
		public string Key { get; }
		public object Image
		{
			get { return image; }
			set { image = value; Changed?.Invoke(this, EventArgs.Empty); }
		}
		public Color BackColor { get; set; }
		public Color BackColor2 { get; set; }
		public Color BorderColor { get; set; }
		public Color ForeColor { get; set; }
		public GradientStyle BackGradientStyle { get; set; }
		public GradientAlignment BackGradientAlignment { get; set; }
		public FontData FontData { get; } = new FontData();
		public string TextHAlignAsString { get; set; }
		internal event EventHandler Changed;
	}

	/// <summary>The appearances of an element in its states.</summary>
	public class AppearanceSet
	{
		public Appearance Appearance { get; set; } = new Appearance();
		public Appearance CheckedAppearance { get; set; } = new Appearance();
		public Appearance HeaderAppearance { get; set; } = new Appearance();
	}

	/// <summary>A list whose items are also found by their key.</summary>
	public class KeyedList<T> : Collection<T> where T : class
	{
		readonly Func<T, string> keyOf;
		internal KeyedList(Func<T, string> keyOf) { this.keyOf = keyOf; }
		public T this[string key]
		{
			get
			{
				foreach (T item in this)
					if (keyOf(item) == key) return item;
				return null;
			}
		}
		public void AddRange(IEnumerable<T> items)
		{
			foreach (T item in items) Add(item);
		}
	}

	public class AppearancesCollection : KeyedList<Appearance>
	{
		internal AppearancesCollection() : base(a => a.Key) { }
	}
}
