// Stand-in for ComponentOne's C1Excel (C1.C1Excel.C1XLBook): reads the sheets of an .xls file
// through ExcelDataReader, with only the members the program uses.
using System.Collections.Generic;
using System.IO;
using ExcelDataReader;

namespace C1.C1Excel
{
	public class C1XLBook
	{
		public XLSheetCollection Sheets { get; } = new XLSheetCollection();

		public void Load(string fileName)
		{
			Sheets.List.Clear();
			using (FileStream stream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.Read))
			using (IExcelDataReader reader = ExcelReaderFactory.CreateReader(stream))
			{
				do
				{
					XLSheet sheet = new XLSheet();
					while (reader.Read())
					{
						object[] row = new object[reader.FieldCount];
						for (int j = 0; j < row.Length; j++)
							row[j] = reader.GetValue(j);
						sheet.Rows.Add(row);
					}
					Sheets.List.Add(sheet);
				}
				while (reader.NextResult());
			}
		}
	}

	public class XLSheetCollection
	{
		internal readonly List<XLSheet> List = new List<XLSheet>();
		public int Count { get { return List.Count; } }
		public XLSheet this[int index] { get { return List[index]; } }
	}

	public class XLSheet
	{
		internal readonly List<object[]> Rows = new List<object[]>();

		// A cell past the sheet's last row has no text (null); an empty cell inside it has "".
		public XLCell this[int row, int col]
		{
			get
			{
				if (row >= Rows.Count)
					return new XLCell(null, null);
				object[] r = Rows[row];
				object value = col < r.Length ? r[col] : null;
				return new XLCell(value, value == null ? "" : value.ToString());
			}
		}
	}

	public class XLCell
	{
		internal XLCell(object value, string text)
		{
			Value = value;
			Text = text;
		}
		public object Value { get; }
		public string Text { get; }
	}
}
