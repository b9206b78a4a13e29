/*
 * Hosts a WinForms GMap.NET map inside this WPF user control and draws farm data on it: fields
 * (Schlag) and their sub-plots (Satz), sketches, routes, GPS tracks, info points and pins, each
 * kind on its own GMapOverlay. The surrounding application calls the public methods to draw or
 * clear a layer. Map mouse events come back out as the control's own events, such as SchlagClick,
 * EnterSchlag, PoistionClick and PunktAngeclick. Polygon, marker and route Tags carry the Guid of
 * the data item, which is how clicks are looked up in Daten and how single items are removed
 * again. Drawing a field widens the shared bounds minX to maxY, which the Add methods first reset
 * and CenterMapLocal then uses to centre the map.
 */
using Datenmodel;
using Datenmodel.Buchen;
using Datenmodel.Buchen.BeratungsDetails;
using Datenmodel.GrundDaten;
using Datenmodel.GrundDaten.Betriebe;
using Datenmodel.GrundDaten.GeoDaten;
using Datenmodel.GrundDaten.Saetze;
using Datenmodel.GrundDaten.Schlaege;
using Datenmodel.GrundDaten.Terminals;
using Datenmodel.Stammdaten.StammdatenMasterString;
using Datenmodel.Stuff;
using GMap.NET;
using GMap.NET.MapProviders;
using GMap.NET.WindowsForms;
using GMap.NET.WindowsForms.Markers;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Point = System.Drawing.Point;
using Color = System.Drawing.Color;
using Brushes = System.Drawing.Brushes;
using Pen = System.Drawing.Pen;
using Size = System.Drawing.Size;

namespace MapControl
{
    /// <summary>
    /// Interaction logic for ucMapForm.xaml
    /// </summary>
    public partial class ucMapForm :UserControl
    {
        /// <summary>
        /// The ten overlays are assigned only in the constructor, so every drawing method can use
        /// them directly; only _FMAP goes through a property with extra work.
        /// </summary>
        private GMap.NET.WindowsForms.GMapControl _FMAP;
        private GMap.NET.WindowsForms.GMapOverlay NummernOverlay;
        private GMap.NET.WindowsForms.GMapOverlay MarkerOverlay;
        private GMap.NET.WindowsForms.GMapOverlay POIMarkerOverlay;
        private GMap.NET.WindowsForms.GMapOverlay PolygonOverlay;
        private GMap.NET.WindowsForms.GMapOverlay SkizzenOverlay;
        private GMap.NET.WindowsForms.GMapOverlay RoutenOverlay;
        private GMap.NET.WindowsForms.GMapOverlay RoutenOverlayTOP;
        private GMap.NET.WindowsForms.GMapOverlay KonturOverlay;
        private GMap.NET.WindowsForms.GMapOverlay PunkteOverlay;

        /// <summary>
        /// Shared data model instance. It is used for field and Satz lookups by Guid, for the
        /// current farm, and for the map settings that are read and saved here.
        /// </summary>
        private Daten DModell;
        private GMapMarker CurrentMarker;
        private bool ReagiereAufClick;
        /// <summary>
        /// Bounding box of drawn geometry. Despite the names, minX/maxX collect latitude (Punkt.Y)
        /// and minY/maxY collect longitude (Punkt.X). Each reset sets them to 200/-200, values
        /// outside any coordinate range, so the first point sets both ends. If nothing is added,
        /// the midpoint stays (200 + -200) / 2 = 0 and CenterMapLocal leaves the map where it is.
        /// </summary>
        private double minX;
        private double maxX;
        private double minY;
        private double maxY;
        /// <summary>
        /// The Satz highlighted by the last OnAktuellerSatz call; it is redrawn at normal intensity
        /// when the next one is chosen.
        /// </summary>
        private Satz _OnAktuellerSatz_OldSatz;
        PinMaker Markers;
        /// <summary>
        /// Harvest year stored by AddAlleSchläge(int) and reused by AddAlleSchlägeMultiBetrieb.
        /// </summary>
        private int _Jahr;
        /// <summary>
        /// True only when the last AddAlleSchläge(List) call got exactly one field. It keeps
        /// CenterMapLocal on that field's bounds instead of the farm position, and it stays set
        /// until that overload runs again.
        /// </summary>
        private bool NurEinSchlag;
        /// <summary>
        /// Counter for the fallback labels "S 1", "S 2" and so on in AddSatzSkizze; OnAktuellerSatz
        /// resets it to 0.
        /// </summary>
        int SatzCount;

        /// <summary>
        /// Info point under the mouse pointer, set by FMAP_OnPolygonEnter and cleared on leave.
        /// While it is set, a map click raises PunktAngeclick instead of PoistionClick.
        /// </summary>
        private GeoData GeoPunkt;

        /// <summary>
        /// Info points that FMAP_OnPolygonEnter matches by Id against the Tag of the hovered
        /// polygon; while this is null, hovering never sets GeoPunkt.
        /// </summary>
        public ObservableCollection<GeoData> Punktliste { get; set; }
        /// <summary>
        /// Builds the map control in code and hosts it in wfHostRTFJahr. Assigning FMAP goes
        /// through the property, so the mouse and polygon handlers get attached. The map fetches
        /// tiles only from the server, allows zoom 7 to 22 and starts at zoom 17 on a fixed
        /// position.
        /// </summary>
        public ucMapForm()
        {
            DModell = Daten.get_Instance();
            _OnAktuellerSatz_OldSatz = null;
            Markers = new PinMaker();

            this.InitializeComponent();
            FMAP = new GMapControl();
            GMaps.Instance.Mode = AccessMode.ServerOnly;
            FMAP.MapProvider = GoogleSatelliteMapProvider.Instance;
            FMAP.MinZoom = 7;
            FMAP.MaxZoom = 22;
            FMAP.Zoom = 17;

            FMAP.Position = new PointLatLng(47.754, 9.575);
            FMAP.ShowCenter = false;

            FMAP.AllowDrop = true;
            FMAP.DragButton = System.Windows.Forms.MouseButtons.Left;
            FMAP.MouseWheelZoomEnabled = true;

            // GMap draws overlays in the order they are added. Field polygons therefore lie at the
            // bottom, and RoutenOverlayTOP, the POI markers and NummernOverlay lie above
            // everything else; changing this order changes what covers what.
            PolygonOverlay = new GMapOverlay("polygons");
            FMAP.Overlays.Add(PolygonOverlay);

            KonturOverlay = new GMapOverlay("kontur");
            FMAP.Overlays.Add(KonturOverlay);

            MarkerOverlay = new GMapOverlay("markers");
            FMAP.Overlays.Add(MarkerOverlay);

            PunkteOverlay = new GMapOverlay("punkte");
            FMAP.Overlays.Add(PunkteOverlay);

            RoutenOverlay = new GMapOverlay("routen");
            FMAP.Overlays.Add(RoutenOverlay);


            SkizzenOverlay = new GMapOverlay("skizzen");
            FMAP.Overlays.Add(SkizzenOverlay);

            
            RoutenOverlayTOP = new GMapOverlay("routentop");
            FMAP.Overlays.Add(RoutenOverlayTOP);

            POIMarkerOverlay = new GMapOverlay("POIpunkte");
            FMAP.Overlays.Add(POIMarkerOverlay);

            NummernOverlay = new GMapOverlay("nummern");
            FMAP.Overlays.Add(NummernOverlay);

       

            wfHostRTFJahr.Child = FMAP;
            // Runs after FMAP is created, since cmbMapProvider_SelectionChanged, the handler for
            // the selection made there, writes to FMAP.
            ProvierListeErstllen();
        }
        /// <summary>
        /// Wraps _FMAP so that replacing the control moves the event handlers. The old control is
        /// unsubscribed before the new one is subscribed, so no handler fires twice or from a
        /// discarded control. Both accessors are synchronized on the instance.
        /// </summary>
        private GMapControl FMAP
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _FMAP;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {

                if (_FMAP != null)
                {
                    _FMAP.MouseDown -= FMAP_MouseDown;
                    _FMAP.OnPolygonClick -= FMAP_OnPolygonClick;
                    _FMAP.OnPolygonEnter -= FMAP_OnPolygonEnter;
                    _FMAP.OnPolygonLeave -= FMAP_OnPolygonLeave;

                    _FMAP.OnMapZoomChanged -= FMAP_OnMapZoomChanged;
                    _FMAP.OnMapTypeChanged -= FMAP_OnMapTypeChanged;
                }

                _FMAP = value;
                if (_FMAP != null)
                {
                    _FMAP.MouseDown += FMAP_MouseDown;
                    _FMAP.OnPolygonClick += FMAP_OnPolygonClick;
                    _FMAP.OnPolygonEnter += FMAP_OnPolygonEnter;
                    _FMAP.OnPolygonLeave += FMAP_OnPolygonLeave;

                    _FMAP.OnMapZoomChanged += FMAP_OnMapZoomChanged;
                    _FMAP.OnMapTypeChanged += FMAP_OnMapTypeChanged;
                }
            }
        }


        /// <summary>
        /// PoistionClick carries the latitude, then the longitude, of the clicked point.
        /// </summary>
        public delegate void PoistionClickEventHandler(double X, double Y);
        public event PoistionClickEventHandler PoistionClick;
        /// <summary>
        /// SchlagClick gets null when a clicked polygon's Tag matches neither a field nor a Satz.
        /// </summary>
        public delegate void SchlagClickEventHandler(Schlag Schlag);
        public event SchlagClickEventHandler SchlagClick;
        public delegate void EnterSchlagEventHandler(Schlag Schlag);
        public event EnterSchlagEventHandler EnterSchlag;

        public delegate void MultiWahlEventHandler(bool value);
        public event MultiWahlEventHandler MultiWahl;

        public delegate void PunktAngeclickEventHandler(GeoData PT);
        public event PunktAngeclickEventHandler PunktAngeclick;

        public delegate void ZeigeAlleMarkerEventHandler(bool value);
        public event ZeigeAlleMarkerEventHandler ZeigeAlleMarker;

        /// <summary>
        /// LangZeitPunkte receives the stops longer than 900 seconds that DrawRoute finds when
        /// given a time map; without a time map the list is empty.
        /// </summary>
        public delegate void LangZeitPunkteEventHandler(List<PositionZeitSpanne> value);
        public event LangZeitPunkteEventHandler LangZeitPunkte;

        /// <summary>
        /// Clears RoutenOverlayTOP, which also removes any line from DrawRouteTOP or
        /// DrawAktuellePositon. It then centres the map on the position and draws a red circle of
        /// radius 80 around it. The circle is not hit-testable, so clicks pass through to the field
        /// below. A null position only clears.
        /// </summary>
        public void DrawCenterCircle(PositionZeitSpanne Pos)
        {
            RoutenOverlayTOP.Clear();
            if (Pos == null) return;
            FMAP.Position = Pos.MapPoint;
            List<PointLatLng> pl = new List<PointLatLng>();
            pl = pivotRadius(Pos.MapPoint.Lat, Pos.MapPoint.Lng, 80);
            var opacity = 150;
            GMapPolygon polygon = new GMapPolygon(pl, "");
            polygon.Fill = new SolidBrush(Color.FromArgb(opacity, ColorConvert(Colors.Red)));
            polygon.IsHitTestVisible = false;
            polygon.Stroke = new Pen(ColorConvert(Colors.Red), 2);
            RoutenOverlayTOP.Polygons.Add(polygon);
        }
        /// <summary>
        /// Draws an info point as a sky-blue circle of PT.Radius. An active point (Setaktiv) goes
        /// alone into RoutenOverlay, more opaque (170) and not hit-testable. Otherwise the circle
        /// goes into PunkteOverlay at alpha 80, with a white pin on POIMarkerOverlay. Both carry
        /// PT.Id as Tag, which LöscheInfoPunkt and FMAP_OnPolygonEnter rely on.
        /// </summary>
        public void ZeichneInfoPunkt(GeoData PT, bool Setaktiv = false)
        {
            if (PT == null) return;
            List<PointLatLng> pl = new List<PointLatLng>();
            pl = pivotRadius(PT.Punkt.X, PT.Punkt.Y, PT.Radius);
            var opacity = Setaktiv ? 170 : 80;
            GMapPolygon polygon = new GMapPolygon(pl, PT.Name);
            polygon.Tag = PT.Id;
            polygon.Fill = new SolidBrush(Color.FromArgb(opacity, ColorConvert(Colors.SkyBlue)));
            polygon.IsHitTestVisible = !Setaktiv;
            polygon.Stroke = new Pen(ColorConvert(Colors.SkyBlue), 2);
            // RoutenOverlay polygons are cleared in both cases, so at most one active info point
            // is shown; this also drops any field selection made with AddRemoveSchlag.
            RoutenOverlay.Polygons.Clear();
            if (Setaktiv)
                RoutenOverlay.Polygons.Add(polygon);
            else
            {
                PunkteOverlay.Polygons.Add(polygon);
                GMarkerGoogle marker = new GMarkerGoogle(new PointLatLng(PT.Punkt.X, PT.Punkt.Y), GMarkerGoogleType.white_small);
                marker.ToolTip = new GMapToolTip(marker);
                marker.ToolTip.Marker.ToolTipText = PT.Name;
                marker.Tag = PT.Id;
                POIMarkerOverlay.Markers.Add(marker);
            }

        }
        private object toRad(double deegres)
        {
            return deegres * Math.PI / 180;
        }

        private object toDeg(double radians)
        {
            return radians * 180 / Math.PI;
        }

        /// <summary>
        /// Approximates a circle as 36 points, one every 10 degrees from 0 to 350, using the
        /// destination-point formula on a sphere. R is in kilometres, so dist is taken in metres:
        /// dist 80 gives d = 80 / 6378.137 / 1000 ≈ 1.25e-5 radians. Sirka is used as latitude and
        /// Dlzka as longitude, and each result is built as PointLatLng(lon, lat). Each output point
        /// therefore keeps the first argument's axis as its latitude.
        /// </summary>
        private List<PointLatLng> pivotRadius(double Dlzka, double Sirka, double dist)
        {
            double R = 6378.137;
            var d = (dist / R) / 1000;
            var lat1 = Conversions.ToDouble(toRad(Sirka));
            var lon1 = Conversions.ToDouble(toRad(Dlzka));
            IList pl = new List<PointLatLng>();
            for (int i = 0; i < 360; i += 10)
            {
                var radians = Conversions.ToDouble(toRad(i));
                var newlat = Math.Asin((Math.Sin(lat1) * Math.Cos(d)) + (Math.Cos(lat1) * Math.Sin(d) * Math.Cos(radians)));
                // The longitude offset is divided by 1.6 before it is added, which narrows the
                // circle along the axis that becomes the output latitude.
                var newlon = lon1 + (Math.Atan2(Math.Sin(radians) * Math.Sin(d) * Math.Cos(lat1), Math.Cos(d) - (Math.Sin(lat1) * Math.Sin(newlat))) / 1.6);
                pl.Add(new PointLatLng(Conversions.ToDouble(toDeg(newlon)), Conversions.ToDouble(toDeg(newlat))));
                newlat = 0;
                newlon = 0;
            }

            return (List<PointLatLng>)pl;
        }
        /// <summary>
        /// Clears all of RoutenOverlay, which removes an active info point, then removes the first
        /// polygon and the first POI marker whose Tag equals Id. Each loop breaks right after
        /// Remove, because enumerating a collection further after changing it is not allowed.
        /// </summary>
        public void LöscheInfoPunkt(Guid Id)
        {
            RoutenOverlay.Clear();
            foreach (var poly in PunkteOverlay.Polygons)
            {
                if (Equals(poly.Tag, Id))
                {
                    PunkteOverlay.Polygons.Remove(poly);
                    break;
                }
            }

            foreach (var marker in POIMarkerOverlay.Markers)
            {
                if (Equals(marker.Tag, Id))
                {
                    POIMarkerOverlay.Markers.Remove(marker);
                    break;
                }
            }
        }
        /// <summary>
        /// Shows or hides the multi-select check box; collapsing it does not change whether it is
        /// checked.
        /// </summary>
        public void ZeigeSchlagWahl(bool value)
        {
            if (value)
                chkWählen.Visibility = System.Windows.Visibility.Visible;
            else
                chkWählen.Visibility = System.Windows.Visibility.Collapsed;
        }
        public void ZeigeMarkerWahl(bool value) => chkPunkte.Visibility = value ? Visibility.Visible : Visibility.Collapsed;

        /// <summary>
        /// Shows one field. It clears polygons and markers, resets the bounds and draws the field
        /// without a number pin and not hit-testable, passing OhneID on to AddSchlag. With
        /// MarkerZeigen, every harvest booking that is not deleted adds a red marker for each
        /// positioned detail that is not deleted. Errors in the marker part are reported through
        /// Print.FehlerWindow; centring still runs afterwards and ignores the farm position.
        /// </summary>
        public void OnAktuellerSchlag(Schlag value, bool MarkerZeigen, Guid? OhneID = null)
        {
            OnBasisClear();
            minX = 200;
            maxX = -200;
            minY = 200;
            maxY = -200;
            if (value != null && value.GeoDaten != null)
                AddSchlag(value, false, false, OhneID);
            try
            {
                if (MarkerZeigen)
                {
                    if (value != null)
                    {

                        foreach (var z in value.BuchungsZuordnungen.Values)
                        {
                            if (z.Sammelbuchung.Bereich == BuchungsBereich.Ernte && !z.geloescht)
                            {
                                foreach (var x in z.Sammelbuchung.Details)
                                {
                                    // A detail of another type makes this cast throw; the catch
                                    // below reports it, and that ends the marker loop.
                                    BeratungsDetail B = (BeratungsDetail)x;
                                    if (B.HatPosition && !B.geloescht)
                                    {
                                        GMarkerGoogle marker;
                                        // The note decides the pin. No note gives a plain red pin
                                        // with no tooltip; a note gives a red dot pin whose navy
                                        // tooltip shows the text on hover.
                                        if (string.IsNullOrWhiteSpace(B.Anmerkung))
                                        {
                                            marker = new GMarkerGoogle(new PointLatLng(B.Lat, B.Lng), GMarkerGoogleType.red);
                                            marker.ToolTipMode = MarkerTooltipMode.Never;
                                        }
                                        else
                                        {
                                            marker = new GMarkerGoogle(new PointLatLng(B.Lat, B.Lng), GMarkerGoogleType.red_dot);
                                            marker.ToolTipText = B.Anmerkung;
                                            marker.ToolTip.Fill = Brushes.Navy;
                                            marker.ToolTip.Foreground = Brushes.White;
                                            marker.ToolTip.Stroke = Pens.Red;
                                            marker.ToolTip.TextPadding = new Size(20, 10);
                                            marker.ToolTipMode = MarkerTooltipMode.OnMouseOver;
                                        }

                                        MarkerOverlay.Markers.Add(marker);
                                    }
                                }
                            }
                        }


                    }
                }
            }
            catch (Exception ex)
            {
                Print.FehlerWindow(ex, @"MapViewer -> ucMapForm -> OnAktuellerSchlag", 448);
            }
            // Passes false, so the map centres on the drawn field's bounds; with no field drawn
            // the midpoint is 0 and the map does not move.
            CenterMapLocal(false);
        }

        /// <summary>
        /// Clears markers, routes and polygons of both overlays: field and Satz polygons, Satz
        /// pins, field number pins, detail markers and harvest markers. Routes, sketches, contours
        /// and NummernOverlay stay.
        /// </summary>
        public void OnBasisClear()
        {
            PolygonOverlay.Clear();
            MarkerOverlay.Clear();
        }
        /// <summary>
        /// Draws a sketch in progress after clearing any earlier sketch. The points form a red
        /// line. From three points on, a thin misty-rose line from the first to the last point
        /// previews the closing edge. PointCollection X is used as longitude and Y as latitude.
        /// </summary>
        public void DrawSkizze(System.Windows.Media.PointCollection Points)
        {
            OnSkizzenClear();
            List<PointLatLng> Punkte = new List<PointLatLng>();
            GMapRoute route;
            foreach (var p in Points)
                Punkte.Add(new PointLatLng(p.Y, p.X));
            route = new GMapRoute(Punkte, "");
            route.Stroke = new Pen(System.Drawing.Color.Red, 4f);
            SkizzenOverlay.Routes.Add(route);
            if (Points.Count > 2)
            {
                List<PointLatLng> Autoclose = new List<PointLatLng>();
                Autoclose.Add(new PointLatLng(Points[0].Y, Points[0].X));
                Autoclose.Add(new PointLatLng(Points[Points.Count - 1].Y, Points[Points.Count - 1].X));
                GMapRoute routeAutoClose = new GMapRoute(Autoclose, "");
                routeAutoClose.Stroke = new Pen(System.Drawing.Color.MistyRose, 2f);
                SkizzenOverlay.Routes.Add(routeAutoClose);
            }
        }
        public void OnSkizzenClear()
        {
            SkizzenOverlay.Clear();
        }
        /// <summary>
        /// Draws a red route with a closing line.
        /// </summary>
        public void DrawRoute(List<Punkt> Points)
        {
            DrawRoute(Points, System.Drawing.Color.Red);
        }
        /// <summary>
        /// Replaces the routes with one line of Punkt values (Y latitude, X longitude) in the given
        /// colour; ClearRouten(false) keeps the NummernOverlay markers. With three or more points
        /// and AutoClose, a thin closing line joins the first and last point. With two or fewer
        /// points no closing line is drawn, whatever AutoClose says.
        /// </summary>
        public void DrawRoute(List<Punkt> Points, System.Drawing.Color Farbe, bool AutoClose = true)
        {
            ClearRouten(false);
            List<PointLatLng> Punkte = new List<PointLatLng>();
            GMapRoute route;
            foreach (var p in Points)
                Punkte.Add(new PointLatLng(p.Y, p.X));
            route = new GMapRoute(Punkte, "");
            route.Stroke = new Pen(Farbe, 4f);
            RoutenOverlay.Routes.Add(route);
            if (Points.Count > 2)
            {
                List<PointLatLng> Autoclose = new List<PointLatLng>();
                Autoclose.Add(new PointLatLng(Points[0].Y, Points[0].X));
                Autoclose.Add(new PointLatLng(Points[Points.Count - 1].Y, Points[Points.Count - 1].X));
                if (AutoClose)
                {
                    GMapRoute routeAutoClose = new GMapRoute(Autoclose, "");
                    routeAutoClose.Stroke = new Pen(System.Drawing.Color.MistyRose, 2f);
                    RoutenOverlay.Routes.Add(routeAutoClose);
                }
            }
        }
      
        public void DrawRouteTOP(System.Windows.Media.PointCollection Points)
        {
            RoutenOverlayTOP.Clear();
            List<PointLatLng> Punkte = new List<PointLatLng>();
            GMapRoute route;
            foreach (var p in Points)
                Punkte.Add(new PointLatLng(p.Y, p.X));
            route = new GMapRoute(Punkte, "");
            route.Stroke = new Pen(System.Drawing.Color.Yellow, 6f);
            RoutenOverlayTOP.Routes.Add(route);
        }
        /// <summary>
        /// Lets callers on other threads draw. On the UI thread DrawRouteZeichnen runs at once;
        /// otherwise it is queued with BeginInvoke and runs later, after this method has returned.
        /// </summary>
        public void DrawRouteDispatcher(List<Punkt> Points, int Nummer = 0, System.Windows.Media.Color Farbe = new System.Windows.Media.Color(), bool CenterRoute = false, bool KurzeRouteMarkieren = false)
        {
            if (Dispatcher.CheckAccess())
            {
                DrawRouteZeichnen(Points, Nummer, Farbe, CenterRoute, KurzeRouteMarkieren);
            }
            else
            {
                this.Dispatcher.BeginInvoke(new Action(() => DrawRouteZeichnen(Points, Nummer, Farbe, CenterRoute, KurzeRouteMarkieren)));
            }
        }
        /// <summary>
        /// Draws a terminal's latest track as narrowing segments. The ten newest points are ordered
        /// newest first, and the first loop pass only stores its point because Altpunkt is still
        /// empty. Each later pass draws a segment from the previous point to this one: 10 wide for
        /// the first, then one narrower each time, so up to nine segments run from 10 down to 2.
        /// The end pin and the returned Punkt are the second-newest point. With fewer than two
        /// points nothing is drawn and default(Punkt) is returned.
        /// </summary>
        public Punkt DrawAktuellePositon(Terminal DV, Datenmodel.Buchen.TrackingSequenzen.TrackingSequenz Spur)
        {
            var Liste = Spur.PunktListe.OrderByDescending(P => P.Zeitpunkt).Take(10).ToList();
            PointLatLng Altpunkt = new PointLatLng();
            Punkt FirstPunkt = default(Punkt);
            Color Ccolor = ColorConvert(DV.Farbe);
            int Width = 10;
            foreach (var TP in Liste)
            {
                PointLatLng Neupunkt = new PointLatLng(TP.YPos(), TP.Xpos());
                if (!Altpunkt.IsEmpty)
                {
                    if (Width == 10)
                    {
                        FirstPunkt = new Punkt(TP.Xpos(), TP.YPos());
                        GMapMarker Marker = new GMarkerGoogle(Neupunkt, (Bitmap)Markers.CreatEndePin(DV.Farbe));
                        Marker.ToolTip = new GMapToolTip(Marker);
                        Marker.ToolTip.Marker.ToolTipText = DV.Name;
                        // The pin goes into RoutenOverlay and the segments into RoutenOverlayTOP;
                        // neither overlay is cleared here, so repeated calls add up.
                        RoutenOverlay.Markers.Add(Marker);
                    }
                        
                    List<PointLatLng> SegmentPunkte = new List<PointLatLng>()
                    {
                        Altpunkt,
                        Neupunkt
                    };
                    GMapRoute Posline = new GMapRoute(SegmentPunkte, "");
                    Posline.Stroke = new Pen(Ccolor, Width);
                    RoutenOverlayTOP.Routes.Add(Posline);
                    Width--;
                }

                Altpunkt = Neupunkt;
            }
            return FirstPunkt;
        }
        /// <summary>
        /// Adds a pin with a hover tooltip to NummernOverlay: green for Gutpunkt, yellow for
        /// Eigenmarker, red for any other type. A blank Text falls back to the type's name.
        /// </summary>
        public void DrawPin(Punkt p, GeoDetailTyp PunktTyp, string Text)
        {

            GMarkerGoogleType Pintype;
            if (PunktTyp == GeoDetailTyp.Gutpunkt)
            {
                Pintype = GMarkerGoogleType.green;
            }
            else if (PunktTyp == GeoDetailTyp.Eigenmarker)
            {
                Pintype = GMarkerGoogleType.yellow;
            }
            else
            {
                Pintype = GMarkerGoogleType.red;
            }
            GMapMarker Marker = new GMarkerGoogle(new PointLatLng(p.Y, p.X), Pintype);
            if (string.IsNullOrWhiteSpace(Text))
                Text = PunktTyp.ToString();
            Marker.ToolTipText = Text;
            Marker.ToolTip.Fill = Brushes.Navy;
            Marker.ToolTip.Foreground = Brushes.White;
            Marker.ToolTip.Stroke = Pens.Red;
            Marker.ToolTip.TextPadding = new Size(20, 10);
            Marker.ToolTipMode = MarkerTooltipMode.OnMouseOver;
            NummernOverlay.Markers.Add(Marker);
        }
        /// <summary>
        /// Adds one point marker per vertex to NummernOverlay, each tagged with its index in Points
        /// so the vertices can be told apart. The offset moves the image by half its size up and
        /// left, so its centre sits on the point: a 12×12 image gets offset (-6, -6). All markers
        /// share one image from CreatePoint.
        /// </summary>
        public void DrawAnfasser(List<Punkt> Points, System.Windows.Media.Color? Farbe = null)
        {
            var Pin = Markers.CreatePoint();
            int i = 0;
            foreach (var punkt in Points)
            {
                GMapMarker marker = new GMarkerGoogle(new PointLatLng(punkt.Y, punkt.X), (Bitmap)Pin);
                marker.Offset = new Point((int)Math.Round(Pin.Width / 2D * -1), (int)Math.Round(Pin.Height / 2D * -1));
                marker.Tag = i;
                NummernOverlay.Markers.Add(marker);
                i++;
            }
        }

       

        /// <summary>
        /// Draws into the given overlay; AddSchlag uses this to put field details into
        /// MarkerOverlay.
        /// </summary>
        private void DrawDetailInfo(GeoData GData, bool InEdit, GMapOverlay Layer)
        {

            DrawDetailInfos(GData, InEdit, Layer);
        }
        /// <summary>
        /// Draws into NummernOverlay while editing and into SkizzenOverlay otherwise.
        /// </summary>
        public void DrawDetailInfo(GeoData GData, bool InEdit)
        {

            DrawDetailInfos(GData, InEdit);
        }
        /// <summary>
        /// Draws one geo detail in one of three ways, chosen by LinienTyp. Point types
        /// (Eigenmarker, Gutpunkt, Schaden) become a pin tagged with GData.Id, in dot style while
        /// editing. Area types (Kontamination, Schadensfläche) become a filled polygon at alpha 128
        /// with the outline drawn as a route. Every other type becomes a line coloured by type and
        /// tagged with GData.Id, 6 wide while editing and 3 otherwise.
        /// </summary>
        private void DrawDetailInfos(GeoData GData,bool InEdit, GMapOverlay Layer = null)
        {
            GMapOverlay O;
            if (Layer == null)
            {
                O = InEdit ? NummernOverlay : SkizzenOverlay;
            }
            else
                O = Layer;
            if (GData.LinienTyp == GeoDetailTyp.Eigenmarker ||
                GData.LinienTyp == GeoDetailTyp.Gutpunkt ||
                GData.LinienTyp == GeoDetailTyp.Schaden)
            {
                Punkt PT = GData.Punkt;

                GMarkerGoogleType Pintype;
                if (GData.LinienTyp == GeoDetailTyp.Gutpunkt)
                {
                   Pintype=InEdit ? GMarkerGoogleType.green_dot : GMarkerGoogleType.green;
                }
                else if (GData.LinienTyp == GeoDetailTyp.Eigenmarker)
                {
                    Pintype = InEdit ? GMarkerGoogleType.yellow_dot : GMarkerGoogleType.yellow;
                }
                else
                {
                    Pintype = InEdit ? GMarkerGoogleType.red_dot : GMarkerGoogleType.red;
                }
                string Name;
                GMapMarker Marker = new GMarkerGoogle(new PointLatLng(PT.Y, PT.X), Pintype);
                // A blank name shows the type's name in the tooltip.
                if (string.IsNullOrWhiteSpace(GData.Name))
                    Name = GData.LinienTyp.ToString();
                else
                    Name = GData.Name;
                Marker.ToolTipText = Name;
                Marker.ToolTip.Fill = Brushes.Navy;
                Marker.ToolTip.Foreground = Brushes.White;
                Marker.ToolTip.Stroke = Pens.Red;
                Marker.ToolTip.TextPadding = new Size(20, 10);
                Marker.ToolTipMode = MarkerTooltipMode.OnMouseOver;
                Marker.Tag = GData.Id;
                O.Markers.Add(Marker);
            }
            else if (GData.LinienTyp == GeoDetailTyp.Kontamination || GData.LinienTyp == GeoDetailTyp.Schadensfläche)
            {
                System.Drawing.Color Farbe;
                if (GData.LinienTyp == GeoDetailTyp.Schadensfläche)
                {
                    Farbe = Color.Red;
                }
                else
                {
                    Farbe = System.Drawing.Color.Yellow;
                }

                // The fill polygon and the outline route use the same points; neither carries a
                // Tag.
                List<PointLatLng> Punkte = new List<PointLatLng>();
                GMapRoute route;
                foreach (var p in GData.PolyLine)
                    Punkte.Add(new PointLatLng(p.Y, p.X));
                route = new GMapRoute(Punkte, "");
                route.Stroke = new Pen(Farbe, 4f);


                GMapPolygon polygon = new GMapPolygon(Punkte, GData.Name);
                polygon.Fill = new SolidBrush(Color.FromArgb(128, Farbe));
                polygon.Stroke = new Pen(Color.Transparent);
                O.Polygons.Add(polygon);
                O.Routes.Add(route);



                // The closing line from the last point back to the first is drawn only from three
                // points on. While editing it uses a lighter colour, misty rose or light
                // goldenrod; otherwise it uses the area colour.
                if (GData.PolyLine.Count > 2)
                {
                    Color RP;
                    if (InEdit)
                    {
                        if (GData.LinienTyp == GeoDetailTyp.Schadensfläche)
                        {
                            RP = Color.MistyRose;
                        }
                        else
                        {
                            RP = Color.LightGoldenrodYellow;
                        }
                    }
                    else
                        RP = Farbe;
                    List<PointLatLng> Autoclose = new List<PointLatLng>();
                    Autoclose.Add(new PointLatLng(GData.PolyLine[0].Y, GData.PolyLine[0].X));
                    Autoclose.Add(new PointLatLng(GData.PolyLine[GData.PolyLine.Count - 1].Y, GData.PolyLine[GData.PolyLine.Count - 1].X));
                    GMapRoute routeAutoClose = new GMapRoute(Autoclose, "");
                    routeAutoClose.Stroke = new Pen(RP, 2);
                    O.Routes.Add(routeAutoClose);
                }
            }
            else
            {
                List<PointLatLng> Punkte = new List<PointLatLng>();
                GMapRoute route;
                System.Windows.Media.Color Farbe;
                foreach (var p in GData.PolyLine)
                    Punkte.Add(new PointLatLng(p.Y, p.X));
                switch (GData.LinienTyp ) { 
                    case GeoDetailTyp.Deklaration:
                        Farbe = System.Windows.Media.Colors.Orange;
                        break;
                    case GeoDetailTyp.WegGrün:
                        Farbe = System.Windows.Media.Colors.Blue;
                        break;
                    case GeoDetailTyp.Entwässerung:
                        Farbe = System.Windows.Media.Colors.Yellow;
                        break;
                    default:
                        Farbe = System.Windows.Media.Colors.Red;
                        break;
                };
                route = new GMapRoute(Punkte, "");
                route.Tag = GData.Id;
                route.Stroke = new Pen(ColorConvert(Farbe), InEdit ? 6: 3);
                O.Routes.Add(route);
            }
        }
        /// <summary>
        /// Removes the first route or, if none matches, the first marker in SkizzenOverlay whose
        /// Tag equals GData.Id, and stops after one removal. Only routes and markers of
        /// SkizzenOverlay are searched; polygons and the other overlays are not.
        /// </summary>
        public void RemoveItem(GeoData GData)
        {
            foreach (var route in SkizzenOverlay.Routes)
            {
                if (Equals(route.Tag, GData.Id))
                {
                    SkizzenOverlay.Routes.Remove(route);
                    return;
                }
            }
            foreach (var marker in SkizzenOverlay.Markers)
            {
                if (Equals(marker.Tag, GData.Id))
                {
                    SkizzenOverlay.Markers.Remove(marker);
                    return;
                }
            }
        }


        /// <summary>
        /// Draws a route and, when TimePosMap is given, looks through it for stops. TimePosMap keys
        /// are Unix seconds and the values are positions; runs of equal positions are counted in
        /// Gleichpunkte as the entries are walked. Markers go to NummernOverlay. Stays of over 35
        /// repeats always get one; other position changes get one only with ZeichneAlleMarker.
        /// Stops longer than 900 seconds are collected and passed to LangZeitPunkte. The line is
        /// red unless another colour is given.
        /// </summary>
        public void DrawRoute(List<Punkt> Points, int Nummer = 0, System.Windows.Media.Color Farbe = new System.Windows.Media.Color(), bool CenterRoute = false, Datenmodel.Dictionary<int, Punkt> TimePosMap = null, bool ZeichneAlleMarker = false)
        {
            var Pin = Markers.CreatePlakete(Nummer.ToString());
            var Route = new List<PointLatLng>();
            GMapRoute Gra;
            int Mark = 0;
            int LetzterZeitstempel = 0;
            int TimeGap = 0;
            int NewTimeStamp = 0;
            Punkt oldP = default(Punkt);
            int Gleichpunkte = 0;
          
         
            List<PositionZeitSpanne> Ausgabe = new List<PositionZeitSpanne>();
            // Without a time map, a numbered plaque goes on every second point when Nummer is
            // above 0. Mark cycles 1, then 2 reset to 0, so 5 points get plaques on points 1, 3
            // and 5.
            if (TimePosMap == null)
            {
                foreach (var punkt in Points)
                {
                    Route.Add(new PointLatLng(punkt.Y, punkt.X));
                    if (Nummer > 0)
                    {
                        Mark += 1;
                        if (Mark == 1)
                        {
                            GMapMarker EmtyMarker = new GMarkerGoogle(new PointLatLng(punkt.Y, punkt.X), (Bitmap)Pin);
                            NummernOverlay.Markers.Add(EmtyMarker);
                        }
                        else if (Mark == 2)
                            Mark = 0;

                    }
                }
            }
            else
            {
                foreach (var TimePos in TimePosMap)
                {
                    Guid? SpannenId = null;
                    PositionZeitSpanne NewSpanne = null;

                    // TimeGap is the gap in seconds between this entry and the previous one.
                    // It stays 0 for the first entry.
                    if (LetzterZeitstempel > 0)
                    {
                        TimeGap = TimePos.Key - LetzterZeitstempel;
                    }
                    Route.Add(new PointLatLng(TimePos.Value.Y, TimePos.Value.X));
                    GMarkerGoogleType GType;
                    var ZeichenMarker = false;
                    // A repeat of the previous position is only counted; all marker work happens
                    // when the position changes.
                    if (oldP == TimePos.Value)
                    {
                        Gleichpunkte += 1;
                    }
                    else
                    {
                        // Fewer than two repeats counts as a moving point. It gets a yellow dot
                        // when more than 12 seconds passed since the previous entry, a small blue
                        // pin otherwise, with its time as tooltip, and it is shown only with
                        // ZeichneAlleMarker.
                        if (Gleichpunkte < 2)
                        {
                            if (TimeGap > 12)
                            {
                                GType = GMarkerGoogleType.yellow_dot;
                            }
                            else
                            {
                                GType = GMarkerGoogleType.blue_small;
                            }
                            GMapMarker marker = new GMarkerGoogle(new PointLatLng(TimePos.Value.Y, TimePos.Value.X), GType);
                            marker.ToolTip = new GMapToolTip(marker);
                            marker.ToolTip.Marker.ToolTipText = Conversions.ToString(new DateTime(1970, 1, 1, 0, 0, 0, 0).AddSeconds(TimePos.Key));
                            if (ZeichneAlleMarker)
                                NummernOverlay.Markers.Add(marker);

                        }
                        else
                        {
                            // Two or more repeats: the marker is placed at this entry's position,
                            // the first one after the run of repeats, and Gleichpunkte is reset to
                            // 0 afterwards.
                            GType = GMarkerGoogleType.red_big_stop;

                            object ToolTipText;
                            GMarkerGoogle marker;
                            // More than 5 repeats counts as a stop measured from NewTimeStamp, the
                            // time the position last changed. For g = 4000 s: h = 1, rest = 400, mm
                            // = 6, ss = 40, shown as "1:06:40".
                            if (Gleichpunkte > 5)
                            {
                                var g = TimePos.Key - NewTimeStamp;
                                var rest = g % 3600;
                                var h = g / 3600;
                                var mm = rest / 60;
                                var ss = rest % 60;
                                // Over 35 repeats the big stop marker is always shown through
                                // ZeichenMarker; 6 to 35 repeats give a red dot that is shown only
                                // with ZeichneAlleMarker.
                                if (Gleichpunkte > 35)
                                {
                                    GType = GMarkerGoogleType.red_big_stop;
                                     ZeichenMarker = true;
                                }
                                else
                                    GType =GMarkerGoogleType.red_dot;
                                ToolTipText = Conversions.ToString(new DateTime(1970, 1, 1, 0, 0, 0, 0).AddSeconds(NewTimeStamp)) + "\r\n bis " + Conversions.ToString(new DateTime(1970, 1, 1, 0, 0, 0, 0).AddSeconds(TimePos.Key)) + "\r\n" +
                                    string.Format("{0}:{1:00}:{2:00}",h,mm,ss);
                                // Stops over 900 seconds become one PositionZeitSpanne per
                                // position; if Ausgabe already holds an entry with an equal Point,
                                // none is added. The new entry's Id is put on the marker's Tag, so
                                // the marker and the list entry can be matched.
                                if (g>900)
                                {
                                     var E = Ausgabe.FirstOrDefault(p => p.Point == new Punkt( TimePos.Value.X, TimePos.Value.Y));
                                    if (E == null)
                                    {
                                        NewSpanne = new PositionZeitSpanne();
                                        
                                        NewSpanne.Von = new DateTime(1970, 1, 1, 0, 0, 0, 0).AddSeconds(NewTimeStamp);
                                        NewSpanne.Bis = new DateTime(1970, 1, 1, 0, 0, 0, 0).AddSeconds(TimePos.Key);
                                        NewSpanne.Dauer = string.Format("{0}:{1:00}:{2:00}", h, mm, ss);
                                        NewSpanne.MapPoint = new PointLatLng(TimePos.Value.Y, TimePos.Value.X);
                                        NewSpanne.Point = new Datenmodel.Punkt(TimePos.Value.X, TimePos.Value.Y);
                                        NewSpanne.Id = Guid.NewGuid();
                                        SpannenId = NewSpanne.Id;
                                        
                                        Ausgabe.Add(NewSpanne);
                                    }
                                }
                              
                            }
                            else
                            {
                                // Two to five repeats give a blue dot with this entry's time as
                                // tooltip.
                                GType = GMarkerGoogleType.blue_dot;
                                ToolTipText = new DateTime(1970, 1, 1, 0, 0, 0, 0).AddSeconds(TimePos.Key);
                            }
                            
                            marker = new GMarkerGoogle(new PointLatLng(TimePos.Value.Y, TimePos.Value.X), GType);
                            marker.ToolTip = new GMapToolTip(marker);
                            marker.ToolTip.Marker.ToolTipText = Conversions.ToString(ToolTipText);
                            if (SpannenId.HasValue)
                                marker.Tag = SpannenId;
                            if (ZeichenMarker|| ZeichneAlleMarker)
                                NummernOverlay.Markers.Add(marker);
                            Gleichpunkte = 0;
                        };
                        // Each position change stores its time as the start of a possible stop, so
                        // a stop's duration counts from the first entry of a run of equal
                        // positions to the entry that ends it.
                        NewTimeStamp = TimePos.Key;
                    }

                    oldP = TimePos.Value;
                    LetzterZeitstempel = TimePos.Key;
                }
                    
            }


            // Raised on every call, with an empty list when there is no time map or no stop
            // exceeds 900 seconds.
            LangZeitPunkte?.Invoke(Ausgabe);



            Gra = new GMapRoute(Route, "");
            // A colour equal to new Color() is taken as none passed, so red is used; an explicitly
            // passed colour equal to it also gives red.
            if (Farbe == new System.Windows.Media.Color())
            {
                Gra.Stroke = new Pen(System.Drawing.Color.Red, 4f);
            }
            else
            {
                Gra.Stroke = new Pen(ColorConvert(Farbe), 4f);
            }

            RoutenOverlay.Routes.Add(Gra);
            // Centres on the first point, with Punkt.Y passed as latitude.
            if (CenterRoute)
            {
                if (Points.Count > 0)
                    MapCenterAt(Points[0].Y, Points[0].X);
            }
        }
        /// <summary>
        /// Uses the same plaque numbering as DrawRoute without a time map. With
        /// KurzeRouteMarkieren, a route of fewer than three points also gets a pin on each point in
        /// RoutenOverlay. Nothing is cleared first, so routes add up until ClearRouten.
        /// </summary>
        public void DrawRouteZeichnen(List<Punkt> Points, int Nummer = 0, System.Windows.Media.Color Farbe = new System.Windows.Media.Color(), bool CenterRoute = false, bool KurzeRouteMarkieren = false)
        {
            var Pin = Markers.CreatePlakete(Nummer.ToString());
            var Route = new List<PointLatLng>();
            GMapRoute Gra;
            int Mark = 0;
            foreach (var punkt in Points)
            {
                Route.Add(new PointLatLng(punkt.Y,punkt.X));
                if (Nummer>0)
                {
                    Mark += 1;
                    if(Mark == 1)
                    { 
                    GMapMarker EmtyMarker = new GMarkerGoogle(new PointLatLng(punkt.Y,punkt.X), (Bitmap)Pin);
                    NummernOverlay.Markers.Add(EmtyMarker);
                    }else if(Mark==2)
                        Mark = 0;
                    
                }
            }
           
            

            Gra = new GMapRoute(Route, "");
            if (Farbe == new System.Windows.Media.Color())
            {
                Gra.Stroke = new Pen(System.Drawing.Color.Red, 4f);
            }
            else
            {
                Gra.Stroke = new Pen(ColorConvert(Farbe), 4f);
            }

            RoutenOverlay.Routes.Add(Gra);
            if (Points.Count < 3 & KurzeRouteMarkieren)
            {
                foreach (var punkt in Points)
                {
                    GMapMarker RoteMarker = new GMarkerGoogle(new PointLatLng(punkt.Y, punkt.X), (Bitmap)Markers.CreatUnkownPin());
                   
                    RoutenOverlay.Markers.Add(RoteMarker);
                }
            }

            if (CenterRoute)
            {
                if (Points.Count > 0)
                    MapCenterAt(Points[0].Y, Points[0].X);
            }

        }

       

        /// <summary>
        /// Clears routes, markers and polygons of RoutenOverlay, which also drops a field selection
        /// and an active info point. NummernOverlay markers are cleared too, unless ClearNummern is
        /// false.
        /// </summary>
        public void ClearRouten(bool ClearNummern = true)
        {
            RoutenOverlay.Clear();
            if (ClearNummern)
                NummernOverlay.Markers.Clear();
        }
        /// <summary>
        /// Draws a contour on KonturOverlay, tagged with GData.Id for RemoveSkizze. The bounds are
        /// reset and then cover only this contour, so centring moves to its middle: latitudes 47.70
        /// to 47.80 centre at 47.75, and the farm position is not used. Without gefuellt the fill
        /// is transparent; with it the colour is used at alpha 120. A null GData does nothing.
        /// </summary>
        public void AddSkizze(GeoData GData, System.Windows.Media.Color Farbe, bool gefuellt=false, bool Zentriernen=true)
        {
            if (GData != null)
            {
                minX = 200;
                maxX = -200;
                minY = 200;
                maxY = -200;
                List<PointLatLng> Punkte = new List<PointLatLng>();
                foreach (var p in GData.Polygon)
                {
                    if (p.Y < minX)
                        minX = p.Y;
                    if (p.Y > maxX)
                        maxX = p.Y;
                    if (p.X < minY)
                        minY = p.X;
                    if (p.X > maxY)
                        maxY = p.X;
                    Punkte.Add(new PointLatLng(p.Y, p.X));
                }

                var polygon = new GMapPolygon(Punkte, GData.Name);
                polygon.Tag = GData.Id;
                polygon.Fill = gefuellt ? new SolidBrush(Color.FromArgb(120, ColorConvert(Farbe))) : Brushes.Transparent;
                polygon.Stroke = new Pen(ColorConvert(Farbe), 4f);
                KonturOverlay.Polygons.Add(polygon);
                if (Zentriernen)
                    CenterMapLocal(false);
            }
        }
        /// <summary>
        /// Adds a text pin to NummernOverlay. With UpPfeil the vertical offset is set to 0, so the
        /// image's top edge sits on the point and the image hangs below it, while the horizontal
        /// offset stays.
        /// </summary>
        public void AddMarker(Punkt P, string Name, bool UpPfeil=false)
        {
            GMapMarker marker = new GMarkerGoogle(new PointLatLng(P.Y, P.X), (Bitmap)Markers.CreatPin(Name, UpPfeil));
            if (UpPfeil)
            {
                var T = marker.Offset;
                T.Y = 0;
                marker.Offset = T;
            }
            NummernOverlay.Markers.Add(marker);
        }
        /// <summary>
        /// Removes the first contour whose Tag equals GData.Id; any others with the same Id stay.
        /// </summary>
        public void RemoveSkizze(GeoData GData)
        {
            foreach (var polygon in KonturOverlay.Polygons)
            {
                if (Equals(polygon.Tag, GData.Id))
                {
                    KonturOverlay.Polygons.Remove(polygon);
                    break;
                }
            }
        }

        /// <summary>
        /// Highlights one Satz. The previously highlighted one is removed and redrawn at alpha 120,
        /// and the new one is removed and redrawn at alpha 250; neither is hit-testable. Removing
        /// first keeps one polygon per Satz instead of stacking copies. SatzCount restarts, so
        /// fallback labels count from 1. Passing null only returns the previous one to normal.
        /// </summary>
        public void OnAktuellerSatz(Satz value)
        {
            SatzCount = 0;
            if (_OnAktuellerSatz_OldSatz != null)
            {
                foreach (var polygon in PolygonOverlay.Polygons)
                {
                    if (Equals(polygon.Tag, _OnAktuellerSatz_OldSatz.Id))
                    {
                        PolygonOverlay.Polygons.Remove(polygon);
                        break;
                    }
                }
                AddSatzSkizze(_OnAktuellerSatz_OldSatz, false, 120);
            }
            _OnAktuellerSatz_OldSatz = value;

            if (value != null && value.GeoDaten != null)
            {
                foreach (var polygon in PolygonOverlay.Polygons)
                {
                    if (Equals(polygon.Tag, value.Id))
                    {
                        PolygonOverlay.Polygons.Remove(polygon);
                        break;
                    }
                }
                AddSatzSkizze(value, false, 250);
            }
        }

        /// <summary>
        /// Shows all fields of a harvest year that are set to Anzeigen, active and belong to the
        /// current farm, each with a number pin and clickable. The year is kept for
        /// AddAlleSchlägeMultiBetrieb. Centring may use the farm position, unless NurEinSchlag is
        /// still true from an earlier single-field list.
        /// </summary>
        public void AddAlleSchläge(int Jahr)
        {
            _Jahr = Jahr;
            OnBasisClear();
            var Sammlung = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(s => s.Erntejahr == Jahr && s.Anzeigen && s.Betrieb == DModell.AktuellerBetrieb && s.Aktiv);
            minX = 200;
            maxX = -200;
            minY = 200;
            maxY = -200;
            foreach (var Schlg in Sammlung)
            {
                if (Schlg.GeoDaten != null)
                {
                        AddSchlag(Schlg, true, true);
                }
            }
            CenterMapLocal(true);
        }
        /// <summary>
        /// Does the same as AddAlleSchläge(int) for the stored year, but across all farms.
        /// </summary>
        private void AddAlleSchlägeMultiBetrieb()
        {
            OnBasisClear();
            var Sammlung = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(s => s.Erntejahr == _Jahr && s.Anzeigen && s.Aktiv);
            minX = 200;
            maxX = -200;
            minY = 200;
            maxY = -200;
            foreach (var Schlg in Sammlung)
            {
                if (Schlg.GeoDaten != null)
                {
                        AddSchlag(Schlg, true, true);
                }
            }
            CenterMapLocal(true);
        }
        /// <summary>
        /// Shows a given list of fields. With ClearSchläge false they are drawn over what is
        /// already there, yet the bounds are still reset, so centring covers only this list. A
        /// single-field list sets NurEinSchlag, which makes centring use that field rather than the
        /// farm position.
        /// </summary>
        public void AddAlleSchläge(List<Schlag> Liste ,bool Zentriert= true, bool ClearSchläge = true)
        {
            if(ClearSchläge)
                OnBasisClear();
            NurEinSchlag =Liste.Count==1;
            minX = 200;
            maxX = -200;
            minY = 200;
            maxY = -200;
            foreach (var Schlg in Liste)
            {
                if (Schlg.GeoDaten != null)
                {
                
                        AddSchlag(Schlg, true, true);
                }
            }
            CenterMapLocal(Zentriert);
        }
        /// <summary>
        /// Picks the map centre, by default the midpoint of the bounds. When UseBetriebsPosition is
        /// true, NurEinSchlag is false and a current farm exists, the farm's GeoPosition text takes
        /// over. If that text is blank, the position of the farm that
        /// KeyFunktionen.GetUUIDfromValue gives for Landesnummer 1 is used, provided that farm
        /// differs from the current one and has a position.
        /// </summary>
        private void CenterMapLocal(bool UseBetriebsPosition)
        {
            var NewMapX = (minX + maxX) / 2;
            var NewMapY = (minY + maxY) / 2;
            if (!NurEinSchlag & UseBetriebsPosition && DModell.AktuellerBetrieb != null)
            {
                if (!string.IsNullOrWhiteSpace(DModell.AktuellerBetrieb.GeoPosition))
                {
                    var split = DModell.AktuellerBetrieb.GeoPosition.Split(',');
                    NewMapX = Conversions.ToDouble(split[0].Replace(".", ","));
                    NewMapY = Conversions.ToDouble(split[1].Replace(".", ","));
                }
                else
                {
                    var BE = (Betrieb)DModell.Grunddaten.Betriebe.get_GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Landesnummer, 1).Value);
                    if (BE != null && BE != DModell.AktuellerBetrieb && !string.IsNullOrWhiteSpace(BE.GeoPosition))
                    {
                        var split = BE.GeoPosition.Split(',');
                        NewMapX = Conversions.ToDouble(split[0].Replace(".", ","));
                        NewMapY = Conversions.ToDouble(split[1].Replace(".", ","));
                    }
                }
            }

            // A midpoint of exactly 0, as with empty bounds, is taken as nothing to centre on.
            if (NewMapX != 0)
            {
                MapCenterAt(NewMapX, NewMapY);
            }
        }

        /// <summary>
        /// x is the latitude and y the longitude.
        /// </summary>
        public void MapCenterAt(double x, double y)
        {
            FMAP.Position = new PointLatLng(x, y);
        }
        /// <summary>
        /// Centres on a "latitude,longitude" text by collapsing the bounds to that one point, so
        /// their midpoint is the point itself; the farm position is not used.
        /// </summary>
        public void CenterMap(string Position)
        {
            var split = Position.Split(',');
            minX = Conversions.ToDouble(split[0].Replace(".", ","));
            maxX = Conversions.ToDouble(split[0].Replace(".", ","));
            minY = Conversions.ToDouble(split[1].Replace(".", ","));
            maxY = Conversions.ToDouble(split[1].Replace(".", ","));
            CenterMapLocal(false);
        }
        public void CenterMap(bool UseBetriebPosition)
        {
            CenterMapLocal(UseBetriebPosition);
        }
        /// <summary>
        /// Draws one field into PolygonOverlay, tagged with its Id, which FMAP_OnPolygonClick and
        /// FMAP_OnPolygonEnter look up. It widens the shared bounds without resetting them, so
        /// callers reset them first. Any exception ends this field silently; pins, Satz drawings
        /// and bounds already added stay.
        /// </summary>
        private void AddSchlag(Schlag value, bool ShowNummer, bool HitTest, Guid? OhneID = null, bool AddDetailInfo=false)
        {
            var Punkte = new List<PointLatLng>();
            bool first = true;

            try
            {
                foreach (var p in value.GeoDaten.Polygon)
                {
                    // Only the first polygon vertex gets the number pin. first is cleared only
                    // when a pin is drawn, which makes no difference when ShowNummer is false.
                    if (first)
                    {
                        if (ShowNummer)
                        {
                            first = false;
                            GMapMarker SchlagNummer = new GMarkerGoogle(new PointLatLng(p.Y, p.X), (Bitmap)Markers.CreatPin(value.SchlagNr.ToString()));
                            MarkerOverlay.Markers.Add(SchlagNummer);
                        }
                    }
                    if (p.Y < minX)
                        minX = p.Y;
                    if (p.Y > maxX)
                        maxX = p.Y;
                    if (p.X < minY)
                        minY = p.X;
                    if (p.X > maxY)
                        maxY = p.X;
                        Punkte.Add(new PointLatLng(p.Y, p.X));
                }

                var polygon = new GMapPolygon(Punkte, value.Name);
                // Fields split into sub-plots get an outline only, in the main crop colour or
                // white. Each Satz is drawn through AddSatzSkizze at alpha 120, except the one
                // whose GeoDaten.Id equals OhneID. These Satz drawings enter PolygonOverlay before
                // the field polygon itself.
                if (value.TeilschlagSkizzen && value.SatzListe != null)
                {
                    polygon.Fill = Brushes.Transparent;
                    polygon.Stroke = new Pen(value.Hauptkultur != null ? ColorConvert(value.Hauptkultur.Farbe) : Color.White, 4f);
                    foreach (var satz in value.SatzListe)
                    {
                        if (OhneID != null && satz.GeoDaten != null && satz.GeoDaten.Id == OhneID) { }
                        else
                            AddSatzSkizze(satz, HitTest, 120);
                    }
                }
                else
                {
                    // Fields not split into sub-plots are filled with the main crop colour at
                    // alpha 120, or solid white without a crop. Their geo details that are not
                    // deleted are drawn into MarkerOverlay in view mode.
                    if (value.Hauptkultur != null)
                    {
                        polygon.Fill = new SolidBrush(Color.FromArgb(120, ColorConvert(value.Hauptkultur.Farbe)));
                        polygon.Stroke = new Pen(ColorConvert(value.Hauptkultur.Farbe), 2f);
                    }
                    else
                    {
                        polygon.Fill = new SolidBrush(Color.White);
                        polygon.Stroke = new Pen(Color.White, 2);
                    }
                    foreach (var D in value.GeoDaten.GeoChilds.Values)
                    {
                        if (!D.geloescht)
                        {
                            DrawDetailInfo(D, false, MarkerOverlay);
                        }
                    }
                }

                polygon.IsHitTestVisible = HitTest;
                polygon.Tag = value.Id;
                PolygonOverlay.Polygons.Add(polygon);

                // With ShowInnerPolygon set, the inner polygon is added as a white outline without
                // a Tag.
                if (DModell.AktuelleSettings.ShowInnerPolygon)
                {
                    List<PointLatLng> Punkte2 = new List<PointLatLng>();
                    foreach (var p in value.GeoDaten.InnerPolygon)
                        Punkte2.Add(new PointLatLng(p.Y, p.X));
                    GMapPolygon polygon2 = new GMapPolygon(Punkte2, value.Name);
                    polygon2.Fill = Brushes.Transparent;
                    polygon2.Stroke = new Pen(Brushes.White, 3);
                    PolygonOverlay.Polygons.Add(polygon2);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Redraws the fields coloured by soil data for the given mode; the bounds are not reset
        /// here and no centring follows.
        /// </summary>
        public void SchlaegeBoden(List<Schlag> SL, BUModi Modus)
        {
            PolygonOverlay.Clear();
            MarkerOverlay.Clear();
            foreach (var Schlag in SL)
                AddSchlagBU(Schlag, true, true, Modus);
        }
        /// <summary>
        /// Works out pin text and fill colour from the mode, then draws the field like AddSchlag,
        /// but only when its GeoDaten type is Schlag. In Nmin mode a present Nmin value is shown on
        /// a light green field. Without one there is no pin, and the field is yellow when the main
        /// crop's category key is "F", white otherwise. Other modes show the class names of the
        /// soil values and fill with the background colour of the class that fits the mode; fields
        /// without soil values get no pin.
        /// </summary>
        private void AddSchlagBU(Schlag value, bool ShowPin, bool HitTest, BUModi Modus)
        {
            var Punkte = new List<PointLatLng>();
            var FillColor = Color.White;
            var StrokeColor = Color.White;
            string PinText = "";
            switch (Modus)
            {
                case BUModi.Nmin:

                    if (value.AktuellerNmin != null)
                    {
                        PinText = value.AktuellerNmin.NminWert.Value.ToString();
                        FillColor = Color.LightGreen;
                    }
                    else
                    {
                        if (value.Hauptkultur?.Kulturgruppe.KulturKategorie.Key == "F")
                        {
                            FillColor = Color.Yellow;
                        }
                        ShowPin = false;
                    }
                    break;
                default:
                    {
                        var bu = value.BUwerte;
                        if (bu != null)
                        {
                            // Any exception while reading the classes is swallowed, keeping the
                            // pin text and colour set so far; a null MgKlasse only adds nothing to
                            // the text.
                            try
                            {
                                PinText = bu.PKlasse.Name + bu.KKlasse.Name;
                                if (bu.MgKlasse != null)
                                    PinText += bu.MgKlasse.Name;
                                if (Modus == BUModi.Pwerte)
                                {
                                    // Color.FromName with a name that is not a known colour gives
                                    // ARGB 0, which the fill below turns into black at alpha 120.
                                    FillColor = Color.FromName(bu.PKlasse.Hintergrund);
                                }
                                else if (Modus == BUModi.Kwerte)
                                {
                                    FillColor = Color.FromName(bu.KKlasse.Hintergrund);
                                }
                                else if (Modus == BUModi.MGwerte && bu.MgKlasse != null)
                                {
                                    FillColor = Color.FromName(bu.MgKlasse.Hintergrund);
                                }
                            }
                            catch (Exception)
                            {

                            }
                        }
                        else
                        {
                            ShowPin = false;
                        }
                        break;
                    }
                    
            }
            // Fields whose WSGZone is not Keine get a blue outline.
            if (value.WSGZone != WSGZone.Keine)
                StrokeColor = Color.Blue;
            if (value.GeoDaten.LinienTyp == GeoDetailTyp.Schlag)
            {
                bool first = true;
                foreach (var p in value.GeoDaten.Polygon)
                {
                    if (first)
                    {
                        if (ShowPin)
                        {
                            first = false;
                            GMapMarker SchlagNummer = new GMarkerGoogle(new PointLatLng(p.Y, p.X), (Bitmap)Markers.CreatPin(PinText));
                            MarkerOverlay.Markers.Add(SchlagNummer);
                        }
                    }
                    if (p.Y < minX)
                        minX = p.Y;
                    if (p.Y > maxX)
                        maxX = p.Y;
                    if (p.X < minY)
                        minY = p.X;
                    if (p.X > maxY)
                        maxY = p.X;
                    Punkte.Add(new PointLatLng(p.Y, p.X));
                }

                var polygon = new GMapPolygon(Punkte, value.Name);
                polygon.Fill = new SolidBrush(Color.FromArgb(120, FillColor));
                polygon.Stroke = new Pen(StrokeColor, 2f);
                polygon.IsHitTestVisible = HitTest;
                polygon.Tag = value.Id;
                PolygonOverlay.Polygons.Add(polygon);
            }
        }
        /// <summary>
        /// Copies alpha, red, green and blue from a WPF colour into a GDI+ colour.
        /// </summary>
        private Color ColorConvert(System.Windows.Media.Color value)
        {
            return Color.FromArgb(value.A, value.R, value.G, value.B);
        }
        /// <summary>
        /// Clears markers, routes and polygons of NummernOverlay, whereas ClearRouten clears only
        /// its markers.
        /// </summary>
        public void NummernClear() => NummernOverlay.Clear();

        /// <summary>
        /// Puts a numbered pin on the field's first polygon vertex in NummernOverlay; fields
        /// without GeoDaten are skipped.
        /// </summary>
        public void ReihungsNummer(Schlag value, int Nummer)
        {
            if (value.GeoDaten == null)
                return;
            var p = value.GeoDaten.Polygon[0];
            GMapMarker SchlagNummer = new GMarkerGoogle(new PointLatLng(p.Y, p.X), (Bitmap)Markers.CreatPin(Nummer.ToString()));
            NummernOverlay.Markers.Add(SchlagNummer);
        }
        public void ReihungsNummer(GeoData value, string Nummer)
        {
            GMapMarker SchlagNummer = new GMarkerGoogle(new PointLatLng(value.Punkt.Y, value.Punkt.X), (Bitmap)Markers.CreatPin(Nummer));
            NummernOverlay.Markers.Add(SchlagNummer);
        }
        /// <summary>
        /// Draws one Satz into PolygonOverlay; a Satz without GeoDaten draws nothing. A Nullstelle
        /// Satz is a point and gets a label pin. Any other becomes a polygon in its crop colour at
        /// alpha FarbIntensität with a yellow outline, tagged with the Satz Id so
        /// FMAP_OnPolygonClick and OnAktuellerSatz can find it. Both pins and polygons are removed
        /// by OnBasisClear.
        /// </summary>
        private void AddSatzSkizze(Satz value, bool HitTest, int FarbIntensität)
        {
            if (value.GeoDaten != null)
            {
                if (value.GeoDaten.LinienTyp == GeoDetailTyp.Nullstelle)
                {
                    // Label priority is KW, then a QSNummer above 0, then the trimmed name cut to
                    // 6 characters, then "S n" from SatzCount. "Weizenfeld" has 10 characters and
                    // becomes "Weizen"; "Mais" stays as it is.
                    string PinText= "";
                    if(!string.IsNullOrWhiteSpace(value.KW))
                    {
                        PinText = value.KW;
                    }else if (value.QSNummer > 0)
                    {
                        PinText = value.QSNummer.ToString();
                    }else if(!string.IsNullOrWhiteSpace(value.Name))
                    {

                        if (value.Name.Trim().Length < 7)
                        {
                            PinText = value.Name.Trim();
                        }
                        else
                        {
                            PinText = value.Name.Trim().Substring(0, 6);
                        }
                    }
                    else
                    {
                        SatzCount += 1;
                        PinText = "S " + SatzCount;
                    }

                    GMapMarker SchlagNummer = new GMarkerGoogle(new PointLatLng(value.GeoDaten.Punkt.Y, value.GeoDaten.Punkt.X), (Bitmap)Markers.CreatPin(PinText));
                    PolygonOverlay.Markers.Add(SchlagNummer);
                }
                else
                {
                    var Punkte = new List<PointLatLng>();
                    foreach (var p in value.GeoDaten.Polygon)
                        Punkte.Add(new PointLatLng(p.Y, p.X));

                    var polygon = new GMapPolygon(Punkte, value.Name);

                    polygon.Fill = new SolidBrush(Color.FromArgb(FarbIntensität, ColorConvert(value.Kultur.Farbe)));
                    polygon.Stroke = new Pen(Brushes.Yellow, 2f);
                    polygon.IsHitTestVisible = HitTest;
                    polygon.Tag = value.Id;
                    PolygonOverlay.Polygons.Add(polygon);

                    if (DModell.AktuelleSettings.ShowInnerPolygon)
                    {
                        List<PointLatLng> Punkte2 = new List<PointLatLng>();
                        foreach (var p in value.GeoDaten.InnerPolygon)
                            Punkte2.Add(new PointLatLng(p.Y, p.X));
                        GMapPolygon polygon2 = new GMapPolygon(Punkte2, value.Name);
                        polygon2.Fill = Brushes.Transparent;
                        polygon2.Stroke = new Pen(Brushes.White, 3);
                        PolygonOverlay.Polygons.Add(polygon2);
                    }
                }
            }
        }


        /// <summary>
        /// Converts the clicked pixel to latitude and longitude. While the pointer is over an info
        /// point, PunktAngeclick gets that point instead of the position.
        /// </summary>
        private void FMAP_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            var PP = FMAP.FromLocalToLatLng(e.X, e.Y);
            if (GeoPunkt == null)
            {
                PoistionClick?.Invoke(PP.Lat, PP.Lng);
            }
            else
            {
                PunktAngeclick?.Invoke(GeoPunkt);
            }
            if (ReagiereAufClick)
            {
                GMapMarker Marker = new GMarkerGoogle(PP, GMarkerGoogleType.gray_small);
                MarkerOverlay.Markers.Add(Marker);
            }
        }

        
        /// <summary>
        /// Fills the provider list and selects the entry whose Id is saved in the settings. Without
        /// settings the third entry, Google satellite, is selected, matching the constructor. With
        /// settings but no matching Id, nothing is selected and the constructor's provider stays.
        /// </summary>
        private void ProvierListeErstllen()
        {
            cmbMapProvider.Items.Add(GoogleMapProvider.Instance);
            cmbMapProvider.Items.Add(GoogleTerrainMapProvider.Instance);
            cmbMapProvider.Items.Add(GoogleSatelliteMapProvider.Instance);
            cmbMapProvider.Items.Add(GoogleHybridMapProvider.Instance);
            cmbMapProvider.Items.Add(BingMapProvider.Instance);
            cmbMapProvider.Items.Add(BingSatelliteMapProvider.Instance);
            cmbMapProvider.Items.Add(BingHybridMapProvider.Instance);
            cmbMapProvider.Items.Add(OpenCycleLandscapeMapProvider.Instance);
            cmbMapProvider.Items.Add(OpenCycleTransportMapProvider.Instance);
            cmbMapProvider.Items.Add(WikiMapiaMapProvider.Instance);
            cmbMapProvider.Items.Add(ArcGIS_StreetMap_World_2D_MapProvider.Instance);
            cmbMapProvider.Items.Add(ArcGIS_World_Street_MapProvider.Instance);
            cmbMapProvider.Items.Add(ArcGIS_World_Topo_MapProvider.Instance);
            if (DModell?.AktuelleSettings != null)
            {
                foreach (GMapProvider item in cmbMapProvider.Items)
                {
                    if (item.Id == DModell.AktuelleSettings?.MapProvider)
                    {
                        cmbMapProvider.SelectedItem = item;
                        break;
                    }
                }
            }
            else
                cmbMapProvider.SelectedIndex = 2;
        }

        /// <summary>
        /// Applies the chosen provider and saves its Id only when it differs from the stored one,
        /// so the selection restored from the settings at start-up does not save again.
        /// </summary>
        private void cmbMapProvider_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            FMAP.MapProvider = (GMapProvider)cmbMapProvider.SelectedItem;
            var NeuerProvider = (GMapProvider)cmbMapProvider.SelectedItem;
            if (DModell?.AktuelleSettings != null)
            {
                if (NeuerProvider.Id != DModell.AktuelleSettings.MapProvider)
                {
                    DModell.AktuelleSettings.MapProvider = NeuerProvider.Id;
                    DModell.AktuelleSettings.Speichern();
                }
            }
        }

      

        /// <summary>
        /// Manages field selections on RoutenOverlay, drawn almost opaque (alpha 254) and
        /// hit-testable. Adding the field that is already the only selection clears it, so a second
        /// call toggles it off. With ClearOld false, several fields can be selected at once.
        /// Removing takes out the first polygon tagged with the field's Id. FMAP_OnPolygonClick
        /// ignores clicks on these polygons.
        /// </summary>
        public void AddRemoveSchlag(Schlag value, bool Add, bool ClearOld = true)
        {
            if (Add)
            {
                if (RoutenOverlay.Polygons.Count == 1)
                {
                    if (value != null && Equals(RoutenOverlay.Polygons[0].Tag, value.Id))
                    {
                        RoutenOverlay.Clear();
                        return;
                    }
                }

                if (value == null)
                    return;
                if (ClearOld)
                    RoutenOverlay.Clear();
                var Punkte = new List<PointLatLng>();

                foreach (var p in value.GeoDaten.Polygon)
                {
                    Punkte.Add(new PointLatLng(p.Y, p.X));


                }

                var polygon = new GMapPolygon(Punkte, value.Name);


                polygon.Fill = new SolidBrush(Color.FromArgb(254, value.Hauptkultur != null ? ColorConvert(value.Hauptkultur.Farbe) : Color.White));
                polygon.Stroke = new Pen(value.Hauptkultur != null ? ColorConvert(value.Hauptkultur.Farbe) : Color.White, 2f);
                polygon.IsHitTestVisible = true;
                polygon.Tag = value.Id;
                RoutenOverlay.Polygons.Add(polygon);
            }
            else
            {
                foreach (var polygon in RoutenOverlay.Polygons)
                {
                    if (Equals(polygon.Tag, value.Id))
                    {
                        RoutenOverlay.Polygons.Remove(polygon);
                        break;
                    }
                }
            }
        }


        /// <summary>
        /// Turns a polygon click into SchlagClick, skipping polygons on RoutenOverlay. The Tag is
        /// tried as a field Id, then as a Satz Id whose field is passed on; when neither matches,
        /// SchlagClick gets null.
        /// </summary>
        private void FMAP_OnPolygonClick(GMapPolygon item, System.Windows.Forms.MouseEventArgs e)
        {
            if (item.Overlay == RoutenOverlay)
                return;
            var Sel = DModell.Grunddaten.Schlaege.get_GetElement(Conversions.ToGenericParameter<Guid>(item.Tag)) as Schlag;
            if (Sel != null)
            {
                SchlagClick?.Invoke(Sel);
            }
            else
            {
                Satz Sel2 = (Satz)DModell.Grunddaten.SatzDaten.get_GetElement(Conversions.ToGenericParameter<Guid>(item.Tag));
                if (Sel2 != null)
                {
                    SchlagClick?.Invoke(Sel2.Schlag);
                }
                else
                {
                    SchlagClick?.Invoke(null);
                }
            }
        }
        /// <summary>
        /// When the hovered polygon is not a field and Punktliste is set, GeoPunkt becomes the info
        /// point with the same Id, or null if there is none. Otherwise EnterSchlag is raised, with
        /// null when the Tag is not a field and Punktliste is null.
        /// </summary>
        private void FMAP_OnPolygonEnter(GMapPolygon item)
        {
            var S = (Schlag)DModell.Grunddaten.Schlaege.get_GetElement(Conversions.ToGenericParameter<Guid>(item.Tag));
            if (S == null && Punktliste != null)
            {
                GeoPunkt = null;
                foreach (var P in Punktliste)
                {
                    if (P.Id == Conversions.ToGenericParameter<Guid>(item.Tag))
                    {
                        GeoPunkt = P;
                        break;
                    }
                }
            }
            else
            {
                EnterSchlag?.Invoke(S);
            }
        }
        /// <summary>
        /// Leaving any polygon forgets the info point and raises EnterSchlag with null.
        /// </summary>
        private void FMAP_OnPolygonLeave(GMapPolygon item)
        {
            GeoPunkt = null;
            EnterSchlag?.Invoke(null);
        }

        private void FMAP_OnMapZoomChanged()
        {
        }

        public int MaxZoom { get; set; }

        private void FMAP_OnMapTypeChanged(GMapProvider type)
        {
        }

        /// <summary>
        /// Zoom steps stay within the MinZoom and MaxZoom set in the constructor, 7 to 22.
        /// </summary>
        private void btMinus_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (FMAP.Zoom > FMAP.MinZoom)
                FMAP.Zoom -= 1;
        }

        private void btPlus_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (FMAP.Zoom < FMAP.MaxZoom)
                FMAP.Zoom += 1;
        }

        /// <summary>
        /// Entering multi-select shows NummernOverlay and hides MarkerOverlay, clears numbers and
        /// selections, then tells listeners through MultiWahl.
        /// </summary>
        private void chkWählen_Checked(object sender, RoutedEventArgs e)
        {
            NummernOverlay.IsVisibile = true;
            MarkerOverlay.IsVisibile = false;
            NummernOverlay.Clear();
            RoutenOverlay.Clear();
            MultiWahl?.Invoke(true);
        }

        /// <summary>
        /// Leaving multi-select clears numbers and selections, swaps the overlay visibility back
        /// and tells listeners through MultiWahl.
        /// </summary>
        private void chkWählen_Unchecked(object sender, RoutedEventArgs e)
        {
            NummernOverlay.Clear();
            RoutenOverlay.Clear();
            NummernOverlay.IsVisibile = false;
            MarkerOverlay.IsVisibile = true;
            MultiWahl?.Invoke(false);
        }

        /// <summary>
        /// Changing IsChecked raises the box's Checked or Unchecked event; setting the value it
        /// already has raises neither.
        /// </summary>
        public void CheckWählen(bool value)
        {
            chkWählen.IsChecked = value;
        }
        public void SetZoom(int value) => FMAP.Zoom = value;

        /// <summary>
        /// Passes the check box state on through ZeigeAlleMarker.
        /// </summary>
        private void chkPunkte_Checked(object sender, RoutedEventArgs e)
        {
            ZeigeAlleMarker?.Invoke(true);
        }

        private void chkPunkte_Unchecked(object sender, RoutedEventArgs e)
        {
            ZeigeAlleMarker?.Invoke(false);
        }
    }
}
