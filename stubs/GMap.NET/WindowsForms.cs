// Stand-in for GMap.NET (GMap.NET.WindowsForms: GMapControl, GMapOverlay, GMapMarker,
// GMapToolTip, GMapPolygon, GMapRoute), written from the calls of 006_MapControl and
// 007_MapViewer. No map tiles are fetched: the control paints a plain background and draws the
// overlays' polygons, routes, markers and tooltips on it in Web-Mercator projection, pans with
// the drag button, zooms with the wheel and raises the polygon events from hit tests.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using GMap.NET.MapProviders;

namespace GMap.NET.WindowsForms
{
    public delegate void PolygonClick(GMapPolygon item, MouseEventArgs e);
    public delegate void PolygonEnter(GMapPolygon item);
    public delegate void PolygonLeave(GMapPolygon item);
    public delegate void MapZoomChanged();
    public delegate void MapTypeChanged(GMapProvider type);

    public class GMapControl : UserControl
    {
        private GMapProvider mapProvider;
        private double zoom;
        private PointLatLng position;
        private bool dragging, dragged;
        private Point dragStart;
        private PointLatLng dragStartPosition;
        private GMapPolygon hoverPolygon;
        private GMapMarker hoverMarker;

        public GMapControl()
        {
            DoubleBuffered = true;
            BackColor = Color.Gainsboro;
            Overlays.CollectionChanged += (s, e) =>
            {
                if (e.NewItems != null)
                    foreach (GMapOverlay o in e.NewItems) o.Control = this;
                Redraw();
            };
        }

        public event PolygonClick OnPolygonClick;
        public event PolygonEnter OnPolygonEnter;
        public event PolygonLeave OnPolygonLeave;
        public event MapZoomChanged OnMapZoomChanged;
        public event MapTypeChanged OnMapTypeChanged;

        public GMapProvider MapProvider
        {
            get => mapProvider;
            set
            {
                if (value == mapProvider) return;
                mapProvider = value;
                OnMapTypeChanged?.Invoke(value);
                Redraw();
            }
        }

        public int MinZoom { get; set; } = 2;
        public int MaxZoom { get; set; } = 24;

        public double Zoom
        {
            get => zoom;
            // Any value is stored as given. GMap.NET clamps Zoom to MinZoom and MaxZoom in this
            // setter, but here only the wheel handler in OnMouseWheel keeps that range.
            set
            {
                if (value == zoom) return;
                zoom = value;
                OnMapZoomChanged?.Invoke();
                Redraw();
            }
        }

        public PointLatLng Position
        {
            get => position;
            set { position = value; Redraw(); }
        }

        public bool ShowCenter { get; set; } = true;
        public MouseButtons DragButton { get; set; } = MouseButtons.Right;
        public bool MouseWheelZoomEnabled { get; set; } = true;
        public ObservableCollection<GMapOverlay> Overlays { get; } = new ObservableCollection<GMapOverlay>();

        public PointLatLng FromLocalToLatLng(int x, int y) =>
            Projection.FromLocal(x, y, position, zoom, Width, Height);

        private PointF ToLocal(PointLatLng p)
        {
            Projection.ToLocal(p, position, zoom, Width, Height, out double x, out double y);
            return new PointF((float)x, (float)y);
        }

        private Rectangle MarkerBounds(GMapMarker m)
        {
            PointF p = ToLocal(m.Position);
            return new Rectangle((int)p.X + m.Offset.X, (int)p.Y + m.Offset.Y, m.Size.Width, m.Size.Height);
        }

        /// <summary>Repaints; safe to call from any thread.</summary>
        internal void Redraw()
        {
            if (!IsHandleCreated) return;
            if (InvokeRequired) BeginInvoke(new Action(Invalidate));
            else Invalidate();
        }

        private IEnumerable<GMapOverlay> VisibleTopFirst() => Overlays.Where(o => o.IsVisibile).Reverse();

        private GMapPolygon PolygonAt(Point p)
        {
            foreach (GMapOverlay o in VisibleTopFirst())
                foreach (GMapPolygon poly in o.Polygons.Reverse())
                    if (poly.IsHitTestVisible && Inside(poly.Points.Select(ToLocal).ToList(), p))
                        return poly;
            return null;
        }

        private GMapMarker TooltipMarkerAt(Point p)
        {
            foreach (GMapOverlay o in VisibleTopFirst())
                foreach (GMapMarker m in o.Markers.Reverse())
                    if (m.ToolTip != null && m.ToolTipMode == MarkerTooltipMode.OnMouseOver && MarkerBounds(m).Contains(p))
                        return m;
            return null;
        }

        private static bool Inside(List<PointF> ring, PointF p)
        {
            bool inside = false;
            for (int i = 0, j = ring.Count - 1; i < ring.Count; j = i++)
            {
                if ((ring[i].Y > p.Y) != (ring[j].Y > p.Y) &&
                    p.X < (ring[j].X - ring[i].X) * (p.Y - ring[i].Y) / (ring[j].Y - ring[i].Y) + ring[i].X)
                    inside = !inside;
            }
            return inside;
        }

        private void SetHover(GMapPolygon polygon, GMapMarker marker)
        {
            if (polygon != hoverPolygon)
            {
                GMapPolygon old = hoverPolygon;
                hoverPolygon = polygon;
                if (old != null) OnPolygonLeave?.Invoke(old);
                if (polygon != null) OnPolygonEnter?.Invoke(polygon);
            }
            if (marker != hoverMarker)
            {
                hoverMarker = marker;
                Invalidate();
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == DragButton)
            {
                dragging = true;
                dragged = false;
                dragStart = e.Location;
                dragStartPosition = position;
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (dragging)
            {
                if (Math.Abs(e.X - dragStart.X) + Math.Abs(e.Y - dragStart.Y) > 3) dragged = true;
                if (dragged)
                {
                    Projection.ToPixel(dragStartPosition, zoom, out double cx, out double cy);
                    Position = Projection.FromPixel(cx - (e.X - dragStart.X), cy - (e.Y - dragStart.Y), zoom);
                }
            }
            else
            {
                SetHover(PolygonAt(e.Location), TooltipMarkerAt(e.Location));
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            bool click = !dragged;
            dragging = false;
            dragged = false;
            base.OnMouseUp(e);
            if (click)
            {
                GMapPolygon polygon = PolygonAt(e.Location);
                if (polygon != null) OnPolygonClick?.Invoke(polygon, e);
            }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            SetHover(null, null);
            base.OnMouseLeave(e);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            if (MouseWheelZoomEnabled)
            {
                // One wheel notch changes the zoom by exactly one level and Position stays the
                // centre. For example, Zoom 24 with wheel up gives 25, which fails the range test
                // and is dropped. GMap.NET by default also moves the view toward the mouse
                // position.
                double z = Zoom + Math.Sign(e.Delta);
                if (z >= MinZoom && z <= MaxZoom) Zoom = z;
            }
            base.OnMouseWheel(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            g.SmoothingMode = SmoothingMode.AntiAlias;
            foreach (GMapOverlay o in Overlays.Where(o => o.IsVisibile))
            {
                foreach (GMapPolygon poly in o.Polygons)
                {
                    PointF[] pts = poly.Points.Select(ToLocal).ToArray();
                    if (pts.Length < 3) continue;
                    if (poly.Fill != null) g.FillPolygon(poly.Fill, pts);
                    if (poly.Stroke != null) g.DrawPolygon(poly.Stroke, pts);
                }
                foreach (GMapRoute route in o.Routes)
                {
                    PointF[] pts = route.Points.Select(ToLocal).ToArray();
                    if (pts.Length > 1 && route.Stroke != null) g.DrawLines(route.Stroke, pts);
                }
                foreach (GMapMarker m in o.Markers)
                    m.OnRender(g, MarkerBounds(m));
            }
            if (ShowCenter)
            {
                g.DrawLine(Pens.Red, Width / 2 - 5, Height / 2, Width / 2 + 5, Height / 2);
                g.DrawLine(Pens.Red, Width / 2, Height / 2 - 5, Width / 2, Height / 2 + 5);
            }
            if (hoverMarker?.ToolTip != null && !string.IsNullOrEmpty(hoverMarker.ToolTipText))
                hoverMarker.ToolTip.OnRender(g, MarkerBounds(hoverMarker));
        }
    }

    /// <summary>Sets the overlay on items added to an overlay's collections.</summary>
    internal interface IOverlayItem
    {
        GMapOverlay Overlay { set; }
    }

    public class GMapOverlay
    {
        private bool isVisibile = true;

        public GMapOverlay(string id)
        {
            Id = id;
            Markers = Items<GMapMarker>();
            Polygons = Items<GMapPolygon>();
            Routes = Items<GMapRoute>();
        }

        public string Id { get; }
        public ObservableCollection<GMapMarker> Markers { get; }
        public ObservableCollection<GMapPolygon> Polygons { get; }
        public ObservableCollection<GMapRoute> Routes { get; }
        public GMapControl Control { get; internal set; }

        /// <summary>Spelled as the library spells it.</summary>
        public bool IsVisibile
        {
            get => isVisibile;
            set { isVisibile = value; Control?.Redraw(); }
        }

        public void Clear()
        {
            Markers.Clear();
            Polygons.Clear();
            Routes.Clear();
        }

        private ObservableCollection<T> Items<T>() where T : IOverlayItem
        {
            var items = new ObservableCollection<T>();
            items.CollectionChanged += (s, e) =>
            {
                if (e.OldItems != null)
                    foreach (T item in e.OldItems) item.Overlay = null;
                if (e.NewItems != null)
                    foreach (T item in e.NewItems) item.Overlay = this;
                Control?.Redraw();
            };
            return items;
        }
    }

    /// <summary>
    /// GMap.NET also has an Always member that shows the tooltip without hovering. With only these
    /// two members, a tooltip shows only while the pointer is over its marker.
    /// </summary>
    public enum MarkerTooltipMode
    {
        OnMouseOver,
        Never,
    }

    public abstract class GMapMarker : IOverlayItem
    {
        private string toolTipText;

        protected GMapMarker(PointLatLng position)
        {
            Position = position;
        }

        public PointLatLng Position { get; set; }
        public object Tag { get; set; }
        public GMapToolTip ToolTip { get; set; }
        public MarkerTooltipMode ToolTipMode { get; set; } = MarkerTooltipMode.OnMouseOver;

        /// <summary>Offset of the image's top-left corner from the position, in pixels.</summary>
        public Point Offset { get; set; }
        public Size Size { get; set; }
        public GMapOverlay Overlay { get; private set; }
        GMapOverlay IOverlayItem.Overlay { set => Overlay = value; }

        /// <summary>Setting a text gives the marker a tooltip if it has none.</summary>
        public string ToolTipText
        {
            get => toolTipText;
            // GMap.NET creates a GMapRoundedToolTip, and only for a non-empty text. Here a plain
            // GMapToolTip is created even for null or empty text, and OnPaint leaves it undrawn
            // while the text is empty.
            set
            {
                toolTipText = value;
                if (ToolTip == null) ToolTip = new GMapToolTip(this);
            }
        }

        public abstract void OnRender(Graphics g, Rectangle bounds);
    }

    public class GMapToolTip
    {
        private static readonly Font TextFont = new Font(FontFamily.GenericSansSerif, 12f, GraphicsUnit.Pixel);

        public GMapToolTip(GMapMarker marker)
        {
            Marker = marker;
        }

        public GMapMarker Marker { get; }
        public Brush Fill { get; set; } = Brushes.White;
        public Brush Foreground { get; set; } = Brushes.Black;
        public Pen Stroke { get; set; } = Pens.DimGray;
        public Size TextPadding { get; set; } = new Size(10, 10);

        /// <summary>Draws the marker's text in a box to the right of the marker.</summary>
        public void OnRender(Graphics g, Rectangle markerBounds)
        {
            SizeF text = g.MeasureString(Marker.ToolTipText, TextFont);
            var box = new RectangleF(markerBounds.Right + 4, markerBounds.Top,
                text.Width + 2 * TextPadding.Width, text.Height + 2 * TextPadding.Height);
            g.FillRectangle(Fill, box);
            g.DrawRectangle(Stroke, box.X, box.Y, box.Width, box.Height);
            g.DrawString(Marker.ToolTipText, TextFont, Foreground, box.X + TextPadding.Width, box.Y + TextPadding.Height);
        }
    }

    public class GMapPolygon : IOverlayItem
    {
        public GMapPolygon(List<PointLatLng> points, string name)
        {
            Points = new List<PointLatLng>(points);
            Name = name;
        }

        public List<PointLatLng> Points { get; }
        public string Name { get; }
        /// <summary>
        /// Fill and Stroke start null here, and OnPaint skips null ones, so a polygon draws nothing
        /// until they are set. GMap.NET gives both a default.
        /// </summary>
        public Brush Fill { get; set; }
        public Pen Stroke { get; set; }
        public bool IsHitTestVisible { get; set; }
        public object Tag { get; set; }
        public GMapOverlay Overlay { get; private set; }
        GMapOverlay IOverlayItem.Overlay { set => Overlay = value; }
    }

    public class GMapRoute : IOverlayItem
    {
        public GMapRoute(IEnumerable<PointLatLng> points, string name)
        {
            Points = new List<PointLatLng>(points);
            Name = name;
        }

        public List<PointLatLng> Points { get; }
        public string Name { get; }
        /// <summary>
        /// Stroke starts null here, and OnPaint draws a route only when it has a Stroke and at
        /// least two points. GMap.NET gives routes a default pen.
        /// </summary>
        public Pen Stroke { get; set; }
        public object Tag { get; set; }
        public GMapOverlay Overlay { get; private set; }
        GMapOverlay IOverlayItem.Overlay { set => Overlay = value; }
    }
}

namespace GMap.NET.WindowsForms.Markers
{
    /// <summary>Colour and size come from the name: white/gray/red/green/yellow/blue, _small, _big.</summary>
    public enum GMarkerGoogleType
    {
        /// <summary>
        /// GMap.NET's enum has many more members and starts with none and arrow, so these numeric
        /// values differ from the library's; only the names match.
        /// </summary>
        white_small,
        gray_small,
        red,
        red_dot,
        red_big_stop,
        green,
        green_dot,
        yellow,
        yellow_dot,
        blue_small,
        blue_dot,
    }

    /// <summary>A pin whose tip (bottom centre) is on the position.</summary>
    public class GMarkerGoogle : GMapMarker
    {
        private readonly Bitmap bitmap;
        private readonly Color color;
        private readonly bool dot;

        /// <summary>
        /// GMap.NET draws the type's bundled icon image; here a circle of diameter d sits on a
        /// stem. For example, red gives d 16, Size 17×24 and Offset (-8,-24), so the stem's lower
        /// end is on the position.
        /// </summary>
        public GMarkerGoogle(PointLatLng p, GMarkerGoogleType type) : base(p)
        {
            string name = type.ToString();
            color = Color.FromName(name.Split('_')[0]);
            dot = name.EndsWith("_dot");
            int d = name.Contains("_small") ? 10 : name.Contains("_big") ? 22 : 16;
            Size = new Size(d + 1, d + d / 2);
            Offset = new Point(-d / 2, -Size.Height);
        }

        public GMarkerGoogle(PointLatLng p, Bitmap bitmap) : base(p)
        {
            this.bitmap = bitmap;
            Size = bitmap.Size;
            Offset = new Point(-Size.Width / 2, -Size.Height);
        }

        public override void OnRender(Graphics g, Rectangle bounds)
        {
            if (bitmap != null)
            {
                g.DrawImage(bitmap, bounds);
                return;
            }
            int d = bounds.Width - 1;
            g.DrawLine(Pens.Black, bounds.X + d / 2, bounds.Y + d, bounds.X + d / 2, bounds.Bottom);
            using (var fill = new SolidBrush(color)) g.FillEllipse(fill, bounds.X, bounds.Y, d, d);
            g.DrawEllipse(Pens.Black, bounds.X, bounds.Y, d, d);
            if (dot) g.FillEllipse(Brushes.Black, bounds.X + d / 2 - 2, bounds.Y + d / 2 - 2, 4, 4);
        }
    }
}
