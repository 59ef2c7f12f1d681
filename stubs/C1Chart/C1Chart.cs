// Stand-in for the commercial chart control C1.Win.C1Chart (served by no registry): only the members
// EnergyViewer calls, kept as plain settings and handed to ZedGraph for the drawing. Group 0 belongs to
// AxisY, group 1 to AxisY2; an axis whose Compass is West is drawn on the left, East on the right.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZedGraph;

namespace C1.Win.C1Chart
{
    /// <summary>
    /// Imitates the C1Chart control by keeping its settings in plain objects and rebuilding a
    /// ZedGraph pane from them in Redraw. Adding or clearing series and copying data in call
    /// Changed, which queues a single Redraw through BeginInvoke once the handle exists. The enums
    /// hold only the few members used, so Chart2DTypeEnum has just XYPlot and Bar, while C1Chart
    /// also offers types such as Pie and Area.
    /// </summary>
    public enum AnnotationMethodEnum { ValueLabels }
    /// <summary>
    /// Only East and West exist here, while C1Chart's CompassEnum also has North and South.
    /// </summary>
    public enum CompassEnum { East, West }
    public enum BorderStyleEnum { None, Solid }
    public enum GradientStyleEnum { None, DiagonalBackward }
    public enum Chart2DTypeEnum { XYPlot, Bar }
    public enum TickMarksEnum { None, Outside }
    public enum FormatEnum { None }
    public enum LinePatternEnum { Solid }
    public enum HighlightActivationEnum { Always }
    public enum SeriesDisplayEnum { StackedStandard }
    public enum SymbolShapeEnum { None, Dot }
    public enum LightGradientEnum { None, Front }

    public class C1Chart : Control
    {
        readonly ZedGraphControl _zg = new ZedGraphControl();
        bool _pending;

        public Area ChartArea { get; private set; }
        public ChartGroupsCollection ChartGroups { get; private set; }
        public VisualEffects VisualEffects { get; private set; }
        public ChartToolTip ToolTip { get; private set; }
        public bool UseAntiAliasedText { get; set; }

        public C1Chart()
        {
            ChartArea = new Area();
            ChartGroups = new ChartGroupsCollection(this);
            VisualEffects = new VisualEffects();
            ToolTip = new ChartToolTip();
            ChartArea.AxisY.Compass = CompassEnum.West;
            ChartArea.AxisY2.Compass = CompassEnum.East;
            _zg.Dock = DockStyle.Fill;
            _zg.IsEnableZoom = false;
            _zg.IsEnableHPan = false;
            _zg.IsEnableVPan = false;
            _zg.IsShowContextMenu = false;
            _zg.PointValueEvent += (s, pane, curve, i) =>
            {
                var ds = curve.Tag as ChartDataSeries;
                // Only {#YVAL} is filled in here, with the Y value formatted by the current
                // culture, while C1Chart also replaces other placeholders such as {#XVAL}.
                return ds == null ? string.Empty : ds.TooltipText.Replace("{#YVAL}", curve.Points[i].Y.ToString());
            };
            Controls.Add(_zg);
        }

        /// <summary>Data changed: redraw once the caller's work is done.</summary>
        internal void Changed()
        {
            if (_pending || !IsHandleCreated) return;
            _pending = true;
            BeginInvoke((Action)Redraw);
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            Redraw();
        }

        public override void Refresh()
        {
            Redraw();
            base.Refresh();
        }

        void Redraw()
        {
            _pending = false;
            GraphPane p = _zg.GraphPane;
            p.CurveList.Clear();
            p.Title.IsVisible = false;
            p.Legend.IsVisible = false;
            p.IsFontsScaled = false;
            _zg.IsAntiAlias = UseAntiAliasedText;
            _zg.IsShowPointValues = ToolTip.Enabled;
            var st = ChartArea.Style;
            p.Chart.Fill = st.GradientStyle == GradientStyleEnum.None ? new Fill(st.BackColor) : new Fill(st.BackColor, st.BackColor2, 45f);
            p.Chart.Border.IsVisible = st.Border.BorderStyle != BorderStyleEnum.None;

            var yAxes = new[] { ChartArea.AxisY, ChartArea.AxisY2 };
            bool[] used = new bool[2];
            bool stacked = false;
            // Curves earlier in ZedGraph's list are drawn on top, so the group drawn first goes last.
            foreach (ChartGroup g in ChartGroups.OrderByDescending(x => x.DrawingOrder))
            {
                bool onRight = yAxes[g.Index].Compass == CompassEnum.East;
                stacked |= g.ChartType == Chart2DTypeEnum.Bar && g.Stacked;
                foreach (ChartDataSeries ds in g.ChartData.SeriesList)
                {
                    var pts = new PointPairList();
                    int n = Math.Min(ds.X.Data.Length, ds.Y.Data.Length);
                    for (int i = 0; i < n; i++)
                        pts.Add(ds.X.Data[i], ds.Y.Data[i] == g.ChartData.Hole ? PointPairBase.Missing : ds.Y.Data[i]);
                    if (n == 0) continue;
                    CurveItem c;
                    if (g.ChartType == Chart2DTypeEnum.Bar)
                    {
                        var bar = p.AddBar(null, pts, ds.FillStyle.Color1);
                        bar.Bar.Fill = new Fill(ds.FillStyle.Color1);
                        c = bar;
                    }
                    else
                    {
                        var line = p.AddCurve(null, pts, ds.FillStyle.Color1,
                            ds.SymbolStyle.Shape == SymbolShapeEnum.Dot ? SymbolType.Circle : SymbolType.None);
                        line.Line.Width = ds.LineStyle.Thickness;
                        line.Symbol.Size = ds.SymbolStyle.Size;
                        line.Symbol.Fill = new Fill(ds.SymbolStyle.Color);
                        line.Symbol.Border.Color = ds.SymbolStyle.OutlineColor;
                        line.Symbol.Border.IsVisible = ds.SymbolStyle.OutlineWidth > 0;
                        c = line;
                    }
                    c.IsY2Axis = onRight;
                    c.Tag = ds;
                    used[onRight ? 1 : 0] = true;
                }
            }
            p.BarSettings.Type = stacked ? BarType.Stack : BarType.Cluster;

            ApplyX(p.XAxis, ChartArea.AxisX);
            foreach (Axis a in yAxes)
            {
                bool right = a.Compass == CompassEnum.East;
                ZedGraph.Axis z = right ? (ZedGraph.Axis)p.Y2Axis : p.YAxis;
                ApplyCommon(z, a);
                z.IsVisible = !right || used[1] || a.Text.Length > 0;
                z.Type = a.IsLogarithmic ? AxisType.Log : AxisType.Linear;
                z.Scale.MaxAuto = a.AutoMax;
                z.Scale.MinAuto = a.AutoMin || (a.IsLogarithmic && a.Min <= 0);
                if (!a.AutoMax) z.Scale.Max = a.Max;
                if (!z.Scale.MinAuto) z.Scale.Min = a.Min;
                z.Scale.MajorStepAuto = true;
                z.Scale.FormatAuto = true;
            }
            _zg.AxisChange();
            _zg.Invalidate();
        }

        static void ApplyCommon(ZedGraph.Axis z, Axis a)
        {
            z.Title.Text = a.Text;
            z.Title.IsVisible = a.Text.Length > 0;
            foreach (FontSpec f in new[] { z.Title.FontSpec, z.Scale.FontSpec })
            {
                f.Family = a.Font.FontFamily.Name;
                f.Size = a.Font.Size;
                f.FontColor = a.ForeColor;
            }
            z.Color = a.ForeColor;
            z.MajorGrid.IsVisible = a.GridMajor.Visible;
            z.MajorGrid.Color = a.GridMajor.Color;
            z.MajorGrid.DashOff = 0;
            bool major = a.TickMajor != TickMarksEnum.None, minor = a.TickMinor != TickMarksEnum.None;
            z.MajorTic.IsOutside = major; z.MajorTic.IsInside = false; z.MajorTic.IsOpposite = false;
            z.MinorTic.IsOutside = minor; z.MinorTic.IsInside = false; z.MinorTic.IsOpposite = false;
            z.MajorTic.PenWidth = a.Thickness;
        }

        void ApplyX(ZedGraph.Axis z, Axis a)
        {
            ApplyCommon(z, a);
            z.Type = AxisType.Linear;
            var keys = a.ValueLabels.Keys;
            z.ScaleFormatEvent -= XLabel;
            if (a.AnnoMethod == AnnotationMethodEnum.ValueLabels && keys.Count > 0)
            {
                // Only the given values carry a tick label, showing the given text.
                double step = 1;
                for (int i = 1; i < keys.Count; i++) step = i == 1 ? keys[1] - keys[0] : Math.Min(step, keys[i] - keys[i - 1]);
                if (step <= 0) step = 1;
                z.Scale.MajorStepAuto = false;
                z.Scale.MajorStep = step;
                z.Scale.MinorStep = step;
                z.Scale.MinAuto = z.Scale.MaxAuto = false;
                z.Scale.Min = keys[0] - step;
                z.Scale.Max = keys[keys.Count - 1] + step;
                z.ScaleFormatEvent += XLabel;
            }
            else
            {
                z.Scale.MajorStepAuto = z.Scale.MinAuto = z.Scale.MaxAuto = true;
            }
        }

        string XLabel(GraphPane pane, ZedGraph.Axis axis, double val, int index)
        {
            string s;
            return ChartArea.AxisX.ValueLabels.TryGet(val, out s) ? s : string.Empty;
        }
    }

    public class ChartToolTip { public bool Enabled { get; set; } }

    public class Area
    {
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public Axis AxisY2 { get; } = new Axis();
        public Style Style { get; } = new Style();
    }

    public class Style
    {
        public Border Border { get; } = new Border();
        public Color BackColor { get; set; } = Color.White;
        public Color BackColor2 { get; set; } = Color.White;
        public GradientStyleEnum GradientStyle { get; set; }
    }

    public class Border { public BorderStyleEnum BorderStyle { get; set; } }

    public class Axis
    {
        public AnnotationMethodEnum AnnoMethod { get; set; }
        public FormatEnum AnnoFormat { get; set; }
        public ValueLabelsCollection ValueLabels { get; } = new ValueLabelsCollection();
        public string Text { get; set; } = string.Empty;
        public CompassEnum Compass { get; set; }
        public bool IsLogarithmic { get; set; }
        public double Min { get; set; }
        /// <summary>
        /// Max is internal here, so code outside this assembly can set it only through SetMinMax,
        /// while C1Chart exposes Axis.Max publicly.
        /// </summary>
        internal double Max { get; set; }
        public bool AutoMin { get; set; } = true;
        public bool AutoMax { get; set; } = true;
        public TickMarksEnum TickMajor { get; set; } = TickMarksEnum.Outside;
        public TickMarksEnum TickMinor { get; set; }
        public int Thickness { get; set; } = 1;
        public ChartGridStyle GridMajor { get; } = new ChartGridStyle();
        public Color ForeColor { get; set; } = Color.Black;
        public Font Font { get; set; } = Control.DefaultFont;

        public void SetMinMax(double min, double max)
        {
            Min = min; Max = max; AutoMin = false; AutoMax = false;
        }
    }

    public class ChartGridStyle
    {
        public bool Visible { get; set; }
        public LinePatternEnum Pattern { get; set; }
        public Color Color { get; set; } = Color.Gray;
    }

    public class ValueLabelsCollection
    {
        readonly SortedList<double, string> _labels = new SortedList<double, string>();
        internal IList<double> Keys { get { return _labels.Keys; } }
        public void Clear() { _labels.Clear(); }
        public void Add(double value, string text) { _labels[Math.Round(value, 9)] = text; }
        internal bool TryGet(double value, out string text) { return _labels.TryGetValue(Math.Round(value, 9), out text); }
    }

    public class ChartGroupsCollection : IEnumerable<ChartGroup>
    {
        readonly ChartGroup[] _groups;
        internal ChartGroupsCollection(C1Chart chart) { _groups = new[] { new ChartGroup(chart, 0), new ChartGroup(chart, 1) }; }
        public ChartGroup this[int index] { get { return _groups[index]; } }
        public int Count { get { return _groups.Length; } }
        public IEnumerator<ChartGroup> GetEnumerator() { return ((IEnumerable<ChartGroup>)_groups).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class ChartGroup
    {
        internal readonly int Index;
        internal ChartGroup(C1Chart chart, int index) { Index = index; DrawingOrder = index; ChartData = new ChartData(chart, this); }
        public Chart2DTypeEnum ChartType { get; set; }
        public ChartData ChartData { get; private set; }
        public int DrawingOrder { get; set; }
        public bool Stacked { get; set; }
    }

    public class ChartData
    {
        internal ChartData(C1Chart chart, ChartGroup group) { SeriesList = new ChartDataSeriesCollection(chart, group); }
        public ChartDataSeriesCollection SeriesList { get; private set; }
        public Highlight HighLight { get; } = new Highlight();
        /// <summary>Y values equal to Hole are drawn as gaps.</summary>
        public double Hole { get; set; } = double.NaN;
    }

    public class Highlight { public HighlightActivationEnum Activation { get; set; } }

    public class ChartDataSeriesCollection : IEnumerable<ChartDataSeries>
    {
        static readonly Color[] Palette = { Color.SteelBlue, Color.Orange, Color.ForestGreen, Color.Firebrick, Color.MediumPurple, Color.Sienna };
        readonly List<ChartDataSeries> _list = new List<ChartDataSeries>();
        readonly C1Chart _chart;
        readonly ChartGroup _group;
        internal ChartDataSeriesCollection(C1Chart chart, ChartGroup group) { _chart = chart; _group = group; }
        public int Count { get { return _list.Count; } }
        public ChartDataSeries AddNewSeries()
        {
            var ds = new ChartDataSeries(_chart, _group);
            ds.FillStyle.Color1 = Palette[_list.Count % Palette.Length];
            _list.Add(ds);
            _chart.Changed();
            return ds;
        }
        public void Clear() { _list.Clear(); _chart.Changed(); }
        public IEnumerator<ChartDataSeries> GetEnumerator() { return _list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class ChartDataSeries
    {
        internal ChartDataSeries(C1Chart chart, ChartGroup group)
        {
            Group = group;
            X = new ChartDataArray(chart);
            Y = new ChartDataArray(chart);
        }
        public ChartGroup Group { get; private set; }
        public ChartDataArray X { get; private set; }
        public ChartDataArray Y { get; private set; }
        public FillStyle FillStyle { get; } = new FillStyle();
        public string TooltipText { get; set; } = string.Empty;
        public SeriesDisplayEnum Display { get; set; }
        public ChartSymbolStyle SymbolStyle { get; } = new ChartSymbolStyle();
        public ChartLineStyle LineStyle { get; } = new ChartLineStyle();
    }

    public class ChartDataArray
    {
        readonly C1Chart _chart;
        internal double[] Data = new double[0];
        internal ChartDataArray(C1Chart chart) { _chart = chart; }
        public void CopyDataIn(double[] values) { Data = (double[])values.Clone(); _chart.Changed(); }
    }

    public class FillStyle { public Color Color1 { get; set; } }

    public class ChartSymbolStyle
    {
        public SymbolShapeEnum Shape { get; set; }
        public int Size { get; set; } = 5;
        public Color Color { get; set; }
        public Color OutlineColor { get; set; }
        public int OutlineWidth { get; set; }
    }

    public class ChartLineStyle { public int Thickness { get; set; } = 1; }

    /// <summary>The 3D effects are kept as settings only; the stand-in draws flat.</summary>
    public class VisualEffects
    {
        readonly Dictionary<int, VisualEffectsStyle> _styles = new Dictionary<int, VisualEffectsStyle>();
        public VisualEffects() { Styles = new VisualEffectsStyles(_styles); }
        public VisualEffectsStyles Styles { get; private set; }
    }

    public class VisualEffectsStyles
    {
        readonly Dictionary<int, VisualEffectsStyle> _styles;
        internal VisualEffectsStyles(Dictionary<int, VisualEffectsStyle> styles) { _styles = styles; }
        public VisualEffectsStyle this[int index]
        {
            get
            {
                VisualEffectsStyle s;
                if (!_styles.TryGetValue(index, out s)) _styles[index] = s = new VisualEffectsStyle();
                return s;
            }
        }
    }

    public class VisualEffectsStyle
    {
        public bool Enabled { get; set; }
        public bool Scalable { get; set; }
        public float ScaleEffect { get; set; }
        public float Angle { get; set; }
        public EdgeStyle Edge { get; } = new EdgeStyle();
        public LightStyle Light { get; } = new LightStyle();
        public ShadowStyle Shadow { get; } = new ShadowStyle();
    }

    public class EdgeStyle { public float Rounding { get; set; } public float Width { get; set; } }
    public class LightStyle { public LightGradientEnum Gradient { get; set; } public float Focus { get; set; } public float Intensity { get; set; } }
    public class ShadowStyle { public float Offset { get; set; } public int Transparency { get; set; } }
}
