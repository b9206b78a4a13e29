/*
 * User control that draws one Schlag as a tinted polygon on mapAnz and lets the user pick the tile
 * provider from cmbProvider. The constructor fills the combo box, and the selection handler passes
 * the chosen provider to the map. AktuellerSchlag replaces whatever the map shows with the given
 * Schlag's outline and centers the view on it.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shapes;
using static Datenmodel.GrundDaten.Schlaege;
using GMap.NET;
using GMap.NET.MapProviders;
using GMap.NET.WindowsPresentation;
using Path = System.Windows.Shapes.Path;

namespace MapControl
{
    public partial class ucMapControl : UserControl
    {
        public ucMapControl()
        {
            InitializeComponent();
            // Must follow InitializeComponent, because that call creates cmbProvider.
            ProviderlisteErstellen();
        }

        private enum ZorderLAyer
        {
            None,
            Map,
            Markers,
            Polygons,
            Routes,
        }

        private void ProviderlisteErstellen()
        {
            cmbProvider.Items.Add(GoogleMapProvider.Instance);
            cmbProvider.Items.Add(GoogleTerrainMapProvider.Instance);
            cmbProvider.Items.Add(GoogleSatelliteMapProvider.Instance);
            cmbProvider.Items.Add(GoogleHybridMapProvider.Instance);

            cmbProvider.Items.Add(BingMapProvider.Instance);
            cmbProvider.Items.Add(BingSatelliteMapProvider.Instance);
            cmbProvider.Items.Add(BingHybridMapProvider.Instance);

            cmbProvider.Items.Add(OpenCycleLandscapeMapProvider.Instance);
            cmbProvider.Items.Add(OpenCycleTransportMapProvider.Instance);

            cmbProvider.Items.Add(WikiMapiaMapProvider.Instance);

            cmbProvider.Items.Add(ArcGIS_StreetMap_World_2D_MapProvider.Instance);
            cmbProvider.Items.Add(ArcGIS_World_Street_MapProvider.Instance);
            cmbProvider.Items.Add(ArcGIS_World_Topo_MapProvider.Instance);
            // Index 2 is GoogleSatelliteMapProvider, the third item added above, so satellite
            // imagery is the initial choice.
            cmbProvider.SelectedIndex = 2;
        }

        private void MapAnz_OnMarkerClick(GMapMarker item, MouseButtonEventArgs e)
        {
            var poli = item as GMapPolygon;
            if (poli != null)
            {
            }
        }

        private void cmbProvider_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // If the selected item is not a GMapProvider, the as cast yields null and that null is
            // assigned.
            mapAnz.MapProvider = cmbProvider.SelectedItem as GMapProvider;
        }

        public void AktuellerSchlag(Schlag schlag)
        {
            // Clearing first keeps only the current Schlag on the map, and a null Schlag or one
            // without GeoDaten leaves the map empty.
            mapAnz.Markers.Clear();
            if (schlag?.GeoDaten != null)
            {
                List<PointLatLng> points = new List<PointLatLng>();
                foreach (var p in schlag.GeoDaten.Polygon)
                {
                    // PointLatLng takes latitude first, so Y becomes latitude and X becomes
                    // longitude; for example X 9.575 and Y 47.754 give PointLatLng(47.754, 9.575).
                    points.Add(new PointLatLng(p.Y, p.X));
                }

                var polygon = new GMapPolygon(points);
                polygon.ZIndex = 1;
                var path = new Path();
                // The outline uses Hauptkultur.Farbe at full strength and is 2 units wide.
                var hC = (Color)schlag.Hauptkultur.Farbe;
                path.Stroke = new SolidColorBrush(hC);
                path.StrokeThickness = 2;
                // The fill keeps the same RGB with alpha 80 of 255, about 31% opacity, so the map
                // tiles show through the area.
                path.Fill = new SolidColorBrush(Color.FromArgb(80, hC.R, hC.G, hC.B));
                polygon.Shape = path;
                var cenP = schlag.GeoDaten.CenterPoint;
                // This centers on CenterPoint with the same Y-to-latitude swap, and the zoom level
                // is left unchanged.
                mapAnz.Position = new PointLatLng(cenP.Y, cenP.X);
                mapAnz.Markers.Add(polygon);
            }
        }
    }
}
