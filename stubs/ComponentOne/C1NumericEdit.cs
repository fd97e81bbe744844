// Stand-in for ComponentOne's C1NumericEdit (C1.Win.C1Input): a text box holding a number of the DataType set,
// with only the members the program uses.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
	public enum ErrorActionEnum { ResetValue }

	[Flags]
	public enum DropDownControlButtonFlags { None = 0 }

	public class ErrorInfo
	{
		public ErrorActionEnum ErrorAction { get; set; }
		public string ErrorMessage { get; set; }
		public string ErrorMessageCaption { get; set; }
		public bool ShowErrorMessage { get; set; } = true;
		public object ValueOnError { get; set; }
	}

	public class C1NumericEdit : TextBox, ISupportInitialize
	{
		Type dataType = typeof(double);
		object value = 0d;

		public C1NumericEdit()
		{
			Text = "0";
		}

		public ErrorInfo ErrorInfo { get; } = new ErrorInfo();
		public DropDownControlButtonFlags VisibleButtons { get; set; }

		public Type DataType
		{
			get { return dataType; }
			set { dataType = value; Value = this.value; }
		}

		// The number shown, as DataType; text that is no number of that type gives the last good value.
		public object Value
		{
			get
			{
				object v = Parse(Text);
				return v ?? value;
			}
			set
			{
				this.value = Convert.ChangeType(value, dataType);
				Text = Convert.ToString(this.value, CultureInfo.CurrentCulture);
			}
		}

		object Parse(string text)
		{
			foreach (CultureInfo c in new[] { CultureInfo.CurrentCulture, CultureInfo.InvariantCulture })
			{
				try
				{
					return Convert.ChangeType(double.Parse(text, NumberStyles.Float, c), dataType);
				}
				catch (FormatException) { }
				catch (OverflowException) { break; }
			}
			return null;
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar) && "-+.,".IndexOf(e.KeyChar) < 0)
				e.Handled = true;
			base.OnKeyPress(e);
		}

		// Leaving the box with a wrong number: tell it when asked to, then put back ValueOnError or the last good value.
		protected override void OnValidating(CancelEventArgs e)
		{
			object v = Parse(Text);
			if (v == null)
			{
				if (ErrorInfo.ShowErrorMessage && ErrorInfo.ErrorMessage != null)
					MessageBox.Show(ErrorInfo.ErrorMessage, ErrorInfo.ErrorMessageCaption, MessageBoxButtons.OK);
				v = ErrorInfo.ValueOnError ?? value;
			}
			Value = v;
			base.OnValidating(e);
		}

		public void BeginInit() { }
		public void EndInit() { }
	}
}
