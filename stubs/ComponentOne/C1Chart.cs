// Stand-in for ComponentOne's C1Chart (C1.Win.C1Chart): a time chart of data series drawn by ZedGraph,
// with only the members the program uses. Series grow from another thread under lock(series);
// the chart picks up their changes and redraws by itself.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;
using ZedGraph;

namespace C1.Win.C1Chart
{
	public enum SeriesDisplayEnum { Show, Exclude }
	public enum SymbolShapeEnum { None }
	public enum LinePatternEnum { Solid }

	public class C1Chart : Control, ISupportInitialize
	{
		readonly ZedGraphControl zg = new ZedGraphControl();
		readonly TextObj label = new TextObj("", 0.99, 0.01, CoordType.PaneFraction, AlignH.Right, AlignV.Top);
		readonly BoxObj frame = new BoxObj(0, 0, 0, 0, Color.Gray, Color.Empty);
		readonly Timer timer = new Timer();
		internal bool Dirty = true;
		long drawnVersion = -1;
		Point dragLast;
		Rectangle drag;
		int dragAction = -1;

		public C1Chart()
		{
			ChartArea = new ChartAreaSettings(this);
			Legend = new ChartLegend(this);
			Interaction = new ChartInteraction(this);
			ChartGroups.Add(new ChartGroup(this));
			ChartLabels.Add(new ChartLabel(this));

			GraphPane p = zg.GraphPane;
			p.Title.IsVisible = false;
			p.XAxis.Title.IsVisible = false;
			p.YAxis.Title.IsVisible = false;
			label.FontSpec.Border.IsVisible = false;
			label.FontSpec.Fill.IsVisible = false;
			label.IsVisible = false;
			p.GraphObjList.Add(label);
			frame.Fill.IsVisible = false;
			frame.Border.Style = DashStyle.Dash;
			frame.Location.CoordinateFrame = CoordType.PaneFraction;
			frame.IsVisible = false;
			p.GraphObjList.Add(frame);
			zg.Dock = DockStyle.Fill;
			zg.IsShowContextMenu = false;
			zg.IsEnableWheelZoom = false;
			// ZedGraphControl hides the mouse events of Control with its own: take those of Control.
			Control events = zg;
			events.MouseMove += Zg_MouseMove;
			events.MouseDown += Zg_MouseDown;
			events.MouseUp += Zg_MouseUp;
			Controls.Add(zg);
			ApplyInteraction();
			// Unlike C1Chart, which repaints as soon as its series change, changes show up here
			// only on this timer's tick, so up to 300 ms later, and not while a mouse button is
			// held.
			timer.Interval = 300;
			timer.Tick += (s, e) =>
			{
				zg.IsShowPointValues = ToolTip.Enabled;
				if (Visible && MouseButtons == MouseButtons.None)
					Redraw(false);
			};
			timer.Start();
		}

		/// <summary>
		/// PropBag is only stored here, while C1Chart loads the chart's saved settings from it when
		/// it is set.
		/// </summary>
		public string PropBag { get; set; }
		public ChartInteraction Interaction { get; }
		public ChartToolTip ToolTip { get; } = new ChartToolTip();
		public List<ChartGroup> ChartGroups { get; } = new List<ChartGroup>();
		public List<ChartLabel> ChartLabels { get; } = new List<ChartLabel>();
		public ChartAreaSettings ChartArea { get; }
		public ChartLegend Legend { get; }

		public bool UseAntiAliasedGraphics
		{
			get { return zg.IsAntiAlias; }
			set { zg.IsAntiAlias = value; zg.Invalidate(); }
		}

		public void SaveImage(string fileName, ImageFormat format)
		{
			Redraw(true);
			Size size = zg.Width > 0 && zg.Height > 0 ? zg.Size : new Size(640, 480);
			using (Image image = zg.GraphPane.GetImage(size.Width, size.Height, 96f))
				image.Save(fileName, format);
		}

		public void BeginInit() { }
		public void EndInit() { }

		protected override void OnBackColorChanged(EventArgs e)
		{
			base.OnBackColorChanged(e);
			zg.GraphPane.Fill = new Fill(BackColor);
		}

		internal GraphPane Pane { get { return zg.GraphPane; } }

		// The ZedGraph axis that shows the chart's X (time) or Y axis: swapped when the chart area is inverted.
		internal Axis ZAxis(bool x)
		{
			return x != ChartArea.Inverted ? (Axis)zg.GraphPane.XAxis : zg.GraphPane.YAxis;
		}

		internal void ApplyInteraction()
		{
			zg.IsEnableZoom = false;
			zg.IsEnableHPan = zg.IsEnableVPan = Interaction.Enabled;
			zg.PanModifierKeys = Interaction.Actions[2].Modifier;
		}

		internal void UpdateLabel()
		{
			label.Text = ChartLabels[0].Text ?? "";
			label.IsVisible = label.Text != "";
			zg.Invalidate();
		}

		// Copies the series into ZedGraph curves when a series or a setting changed (or when forced) and redraws.
		void Redraw(bool force)
		{
			ChartDataSeriesCollection list = ChartGroups[0].ChartData.SeriesList;
			long version = list.Count;
			foreach (ChartDataSeries s in list)
				version = version * 31 + s.Version;
			if (!force && !Dirty && version == drawnVersion)
				return;
			Dirty = false;
			drawnVersion = version;

			GraphPane p = zg.GraphPane;
			bool inv = ChartArea.Inverted;
			p.XAxis.Type = inv ? AxisType.Linear : AxisType.Date;
			p.YAxis.Type = inv ? AxisType.Date : AxisType.Linear;
			p.Legend.IsVisible = Legend.Visible;
			p.CurveList.Clear();
			foreach (ChartDataSeries s in list)
			{
				if (s.Display == SeriesDisplayEnum.Exclude)
					continue;
				PointPairList points = new PointPairList();
				lock (s)
				{
					int n = Math.Min(s.X.Length, s.Y.Length);
					for (int i = 0; i < n; i++)
					{
						double x = ToDouble(s.X[i]), y = ToDouble(s.Y[i]);
						if (inv) points.Add(y, x);
						else points.Add(x, y);
					}
				}
				LineItem curve = p.AddCurve(s.Label, points, s.LineStyle.Color, SymbolType.None);
				curve.Line.Width = s.LineStyle.Thickness;
				curve.Line.Style = DashStyle.Solid;
				curve.Symbol.Fill = new Fill(s.SymbolStyle.Color);
			}
			p.AxisChange();
			zg.Invalidate();
		}

		static double ToDouble(object v)
		{
			return v is DateTime ? ((DateTime)v).ToOADate() : Convert.ToDouble(v);
		}

		void Zg_MouseDown(object sender, MouseEventArgs e)
		{
			drag = Rectangle.Empty;
			dragAction = -1;
			if (Interaction.Enabled && e.Button == MouseButtons.Left)
			{
				if (ModifierKeys == Interaction.Actions[1].Modifier)
					dragAction = 1;
				else if (ModifierKeys == Interaction.Actions[3].Modifier)
					dragAction = 3;
			}
			dragLast = e.Location;
			OnMouseDown(e);
		}

		// Zoom action: dragging down zooms out, dragging up zooms in, around the point where the drag began.
		// Area zoom action: the dragged rectangle becomes the whole plot.
		void Zg_MouseMove(object sender, MouseEventArgs e)
		{
			GraphPane p = zg.GraphPane;
			if (dragAction == 1 && e.Y != dragLast.Y)
			{
				double f = Math.Pow(1.01, e.Y - dragLast.Y), cx, cy;
				if (drag.IsEmpty)
					drag = new Rectangle(dragLast, new Size(1, 1));
				p.ReverseTransform(drag.Location, out cx, out cy);
				ZoomScale(p.XAxis.Scale, cx, f);
				ZoomScale(p.YAxis.Scale, cy, f);
				dragLast = e.Location;
				p.AxisChange();
				zg.Invalidate();
			}
			else if (dragAction == 3)
			{
				drag = Rectangle.FromLTRB(Math.Min(dragLast.X, e.X), Math.Min(dragLast.Y, e.Y), Math.Max(dragLast.X, e.X), Math.Max(dragLast.Y, e.Y));
				RectangleF r = p.Rect;
				frame.Location.Rect = new RectangleF((drag.X - r.X) / r.Width, (drag.Y - r.Y) / r.Height, drag.Width / r.Width, drag.Height / r.Height);
				frame.IsVisible = true;
				zg.Invalidate();
			}
			OnMouseMove(e);
		}

		void Zg_MouseUp(object sender, MouseEventArgs e)
		{
			if (dragAction == 3 && drag.Width > 3 && drag.Height > 3)
			{
				GraphPane p = zg.GraphPane;
				double x1, y1, x2, y2;
				p.ReverseTransform(new PointF(drag.Left, drag.Bottom), out x1, out y1);
				p.ReverseTransform(new PointF(drag.Right, drag.Top), out x2, out y2);
				p.XAxis.Scale.Min = x1;
				p.XAxis.Scale.Max = x2;
				p.YAxis.Scale.Min = y1;
				p.YAxis.Scale.Max = y2;
				p.AxisChange();
			}
			dragAction = -1;
			drag = Rectangle.Empty;
			frame.IsVisible = false;
			zg.Invalidate();
			OnMouseUp(e);
		}

		static void ZoomScale(Scale s, double c, double f)
		{
			double min = s.Min, max = s.Max;
			s.Min = c - (c - min) * f;
			s.Max = c + (max - c) * f;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				timer.Dispose();
			base.Dispose(disposing);
		}
	}

	public class ChartInteraction
	{
		readonly C1Chart chart;
		bool enabled;
		internal ChartInteraction(C1Chart chart)
		{
			this.chart = chart;
			// rotate (nothing to do on a flat chart), zoom, pan, area zoom
			Keys[] keys = { Keys.None, Keys.Control, Keys.Shift, Keys.Alt };
			foreach (Keys k in keys)
				Actions.Add(new ChartAction(chart, k));
		}
		public bool Enabled
		{
			get { return enabled; }
			set { enabled = value; chart.ApplyInteraction(); }
		}
		public List<ChartAction> Actions { get; } = new List<ChartAction>();
	}

	public class ChartAction
	{
		readonly C1Chart chart;
		Keys modifier;
		internal ChartAction(C1Chart chart, Keys modifier)
		{
			this.chart = chart;
			this.modifier = modifier;
		}
		public Keys Modifier
		{
			get { return modifier; }
			set { modifier = value; chart.ApplyInteraction(); }
		}
	}

	public class ChartToolTip
	{
		public bool Enabled { get; set; }
	}

	public class ChartLabel
	{
		readonly C1Chart chart;
		string text;
		internal ChartLabel(C1Chart chart) { this.chart = chart; }
		public string Text
		{
			get { return text; }
			set { text = value; chart.UpdateLabel(); }
		}
	}

	public class ChartLegend
	{
		readonly C1Chart chart;
		bool visible;
		internal ChartLegend(C1Chart chart) { this.chart = chart; }
		public bool Visible
		{
			get { return visible; }
			set { visible = value; chart.Dirty = true; }
		}
	}

	public class ChartAreaSettings
	{
		readonly C1Chart chart;
		bool inverted;
		internal ChartAreaSettings(C1Chart chart)
		{
			this.chart = chart;
			AxisX = new ChartAxis(chart, true);
			AxisY = new ChartAxis(chart, false);
		}
		public ChartAxis AxisX { get; }
		public ChartAxis AxisY { get; }
		public ChartPlotArea PlotArea { get; } = new ChartPlotArea();

		// Inverted: time runs up the vertical axis, values along the horizontal one.
		public bool Inverted
		{
			get { return inverted; }
			set
			{
				inverted = value;
				AxisX.AutoMin = AxisX.AutoMax = AxisY.AutoMin = AxisY.AutoMax = true;
				chart.Dirty = true;
			}
		}
	}

	public class ChartAxis
	{
		readonly C1Chart chart;
		readonly bool x;
		internal ChartAxis(C1Chart chart, bool x)
		{
			this.chart = chart;
			this.x = x;
		}
		public bool AutoMin
		{
			get { return chart.ZAxis(x).Scale.MinAuto; }
			set { chart.ZAxis(x).Scale.MinAuto = value; chart.Dirty = true; }
		}
		public bool AutoMax
		{
			get { return chart.ZAxis(x).Scale.MaxAuto; }
			set { chart.ZAxis(x).Scale.MaxAuto = value; chart.Dirty = true; }
		}
		public AxisScrollBar ScrollBar { get; } = new AxisScrollBar();
	}

	public class AxisScrollBar
	{
		public double Scale { get; set; } = 1;
	}

	public class ChartPlotArea
	{
		/// <summary>
		/// Nothing reads this list, so alarm zones added to it are never drawn here, unlike
		/// C1Chart, which shades them on the plot area.
		/// </summary>
		public ArrayList AlarmZones { get; } = new ArrayList();
	}

	public class ChartGroup
	{
		readonly C1Chart chart;
		internal ChartGroup(C1Chart chart)
		{
			this.chart = chart;
			ChartData = new ChartData(chart);
		}
		public ChartData ChartData { get; }

		// Turns a point of the control (pixels) into data values: X as an OLE date, Y as the value.
		public void CoordToDataCoord(int x, int y, ref double dataX, ref double dataY)
		{
			double a, b;
			chart.Pane.ReverseTransform(new PointF(x, y), out a, out b);
			dataX = chart.ChartArea.Inverted ? b : a;
			dataY = chart.ChartArea.Inverted ? a : b;
		}
	}

	public class ChartData
	{
		internal ChartData(C1Chart chart)
		{
			SeriesList = new ChartDataSeriesCollection(chart);
			PointStylesList.Add(new PointStyle());
		}
		public ChartDataSeriesCollection SeriesList { get; }
		/// <summary>
		/// Redraw never reads these point styles, so they change nothing here, while C1Chart
		/// applies each one to the points it selects.
		/// </summary>
		public List<PointStyle> PointStylesList { get; } = new List<PointStyle>();
	}

	public class PointStyle
	{
		public int SeriesIndex { get; set; } = -1;
	}

	public class ChartDataSeriesCollection : Collection<ChartDataSeries>
	{
		readonly C1Chart chart;
		internal ChartDataSeriesCollection(C1Chart chart) { this.chart = chart; }
		public void RemoveAll() { Clear(); }
		protected override void InsertItem(int index, ChartDataSeries item) { base.InsertItem(index, item); chart.Dirty = true; }
		protected override void RemoveItem(int index) { base.RemoveItem(index); chart.Dirty = true; }
		protected override void ClearItems() { base.ClearItems(); chart.Dirty = true; }
	}

	// A series; its arrays are changed under lock(series) by the callers. Each change raises Version.
	public class ChartDataSeries
	{
		internal int Version;
		SeriesDisplayEnum display;
		string label;

		public ChartDataSeries()
		{
			X = new ChartDataArray(this);
			Y = new ChartDataArray(this);
			PointData = new ChartPointData(this);
			LineStyle = new ChartLineStyle(this);
			SymbolStyle = new ChartSymbolStyle(this);
		}
		public ChartDataArray X { get; }
		public ChartDataArray Y { get; }
		public ChartPointData PointData { get; }
		public ChartLineStyle LineStyle { get; }
		public ChartSymbolStyle SymbolStyle { get; }
		public string Label
		{
			get { return label; }
			set { label = value; Version++; }
		}
		public SeriesDisplayEnum Display
		{
			get { return display; }
			set { display = value; Version++; }
		}
	}

	public class ChartDataArray
	{
		readonly ChartDataSeries serie;
		readonly List<object> items = new List<object>();
		internal ChartDataArray(ChartDataSeries serie) { this.serie = serie; }
		public int Length { get { return items.Count; } }
		public object this[int index] { get { return items[index]; } }
		public void Add(object value) { items.Add(value); serie.Version++; }
		public void RemoveAt(int index) { items.RemoveAt(index); serie.Version++; }
		internal void Clear() { items.Clear(); serie.Version++; }
	}

	public class ChartPointData
	{
		readonly ChartDataSeries serie;
		internal ChartPointData(ChartDataSeries serie) { this.serie = serie; }
		public void Clear()
		{
			serie.X.Clear();
			serie.Y.Clear();
		}
	}

	public class ChartLineStyle
	{
		readonly ChartDataSeries serie;
		Color color = Color.Black;
		int thickness = 1;
		internal ChartLineStyle(ChartDataSeries serie) { this.serie = serie; }
		public Color Color { get { return color; } set { color = value; serie.Version++; } }
		public int Thickness { get { return thickness; } set { thickness = value; serie.Version++; } }
		/// <summary>
		/// Pattern is stored but never read: Redraw always draws a solid line here, while C1Chart
		/// draws the chosen line pattern.
		/// </summary>
		public LinePatternEnum Pattern { get; set; }
	}

	public class ChartSymbolStyle
	{
		readonly ChartDataSeries serie;
		Color color = Color.Black;
		internal ChartSymbolStyle(ChartDataSeries serie) { this.serie = serie; }
		public Color Color { get { return color; } set { color = value; serie.Version++; } }
		/// <summary>
		/// Shape is stored but never read: Redraw always adds curves with SymbolType.None here,
		/// while C1Chart draws the chosen symbol shape.
		/// </summary>
		public SymbolShapeEnum Shape { get; set; }
	}
}
