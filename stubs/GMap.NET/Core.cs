// Stand-in for GMap.NET (core: GMap.NET.PointLatLng, GMaps, AccessMode), written from the calls
// of 006_MapControl and 007_MapViewer. GMap.NET is not served by the package registry.
using System;
using System.Globalization;

namespace GMap.NET
{
    /// <summary>A geographic position in degrees; the default value is empty.</summary>
    public struct PointLatLng
    {
        private readonly bool notEmpty;

        public PointLatLng(double lat, double lng)
        {
            Lat = lat;
            Lng = lng;
            notEmpty = true;
        }

        public double Lat { get; set; }
        public double Lng { get; set; }
        public bool IsEmpty => !notEmpty;

        public override string ToString() =>
            string.Format(CultureInfo.CurrentCulture, "{{Lat={0}, Lng={1}}}", Lat, Lng);
    }

    public enum AccessMode
    {
        ServerOnly,
        ServerAndCache,
        CacheOnly,
    }

    /// <summary>Process-wide map settings.</summary>
    public class GMaps
    {
        public static GMaps Instance { get; } = new GMaps();
        public AccessMode Mode { get; set; } = AccessMode.ServerAndCache;
    }

    /// <summary>Web-Mercator projection shared by both map controls (256-pixel tiles).</summary>
    internal static class Projection
    {
        private static double MapSize(double zoom) => 256.0 * Math.Pow(2.0, zoom);

        public static void ToPixel(PointLatLng p, double zoom, out double x, out double y)
        {
            double size = MapSize(zoom);
            double lat = Math.Max(-85.05112878, Math.Min(85.05112878, p.Lat));
            double sin = Math.Sin(lat * Math.PI / 180.0);
            x = (p.Lng + 180.0) / 360.0 * size;
            y = (0.5 - Math.Log((1 + sin) / (1 - sin)) / (4 * Math.PI)) * size;
        }

        public static PointLatLng FromPixel(double x, double y, double zoom)
        {
            double size = MapSize(zoom);
            double lng = x / size * 360.0 - 180.0;
            double lat = Math.Atan(Math.Sinh(Math.PI * (1 - 2 * y / size))) * 180.0 / Math.PI;
            return new PointLatLng(lat, lng);
        }

        /// <summary>Local control pixel → position, with Position at the centre of a w×h view.</summary>
        public static PointLatLng FromLocal(double lx, double ly, PointLatLng center, double zoom, double w, double h)
        {
            ToPixel(center, zoom, out double cx, out double cy);
            return FromPixel(cx + lx - w / 2, cy + ly - h / 2, zoom);
        }

        public static void ToLocal(PointLatLng p, PointLatLng center, double zoom, double w, double h, out double lx, out double ly)
        {
            ToPixel(center, zoom, out double cx, out double cy);
            ToPixel(p, zoom, out double px, out double py);
            lx = px - cx + w / 2;
            ly = py - cy + h / 2;
        }
    }
}
