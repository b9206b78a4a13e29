// Stand-in for GMap.NET (GMap.NET.WindowsPresentation: GMapControl, GMapMarker, GMapPolygon),
// written from the calls of 006_MapControl and 007_MapViewer. It keeps the view state and the
// marker list; it fetches no tiles and draws nothing.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Shapes;
using GMap.NET.MapProviders;

namespace GMap.NET.WindowsPresentation
{
    public class GMapControl : ItemsControl
    {
        public GMapProvider MapProvider { get; set; }
        public int MinZoom { get; set; } = 2;
        public int MaxZoom { get; set; } = 24;
        /// <summary>
        /// Plain property here: values outside MinZoom–MaxZoom stay as set; the library's Zoom
        /// dependency property coerces them into that range.
        /// </summary>
        public double Zoom { get; set; }
        public PointLatLng Position { get; set; }
        public bool ShowCenter { get; set; } = true;
        public MouseButton DragButton { get; set; } = MouseButton.Right;
        public ObservableCollection<GMapMarker> Markers { get; } = new ObservableCollection<GMapMarker>();

        public PointLatLng FromLocalToLatLng(int x, int y) =>
            Projection.FromLocal(x, y, Position, Zoom, ActualWidth, ActualHeight);
    }

    public class GMapMarker : INotifyPropertyChanged
    {
        private PointLatLng position;
        private UIElement shape;
        private Point offset;
        private int zIndex;

        public GMapMarker(PointLatLng position)
        {
            this.position = position;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public PointLatLng Position { get => position; set => Set(ref position, value); }
        public UIElement Shape { get => shape; set => Set(ref shape, value); }
        public Point Offset { get => offset; set => Set(ref offset, value); }
        public int ZIndex { get => zIndex; set => Set(ref zIndex, value); }

        /// <summary>
        /// Raises PropertyChanged on every set, even unchanged; the library's marker setters raise
        /// only when the value changes.
        /// </summary>
        private void Set<T>(ref T field, T value, [CallerMemberName] string name = null)
        {
            field = value;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }

    /// <summary>Starts with a Path as its shape, for the caller to style.</summary>
    public class GMapPolygon : GMapMarker
    {
        public GMapPolygon(IEnumerable<PointLatLng> points) : base(points.FirstOrDefault())
        {
            Points = new List<PointLatLng>(points);
            Shape = new Path();
        }

        public List<PointLatLng> Points { get; }
    }
}
