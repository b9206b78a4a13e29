/*
 * Preset map control limited to zoom levels 5 through 22, opening at level 17 over a fixed
 * coordinate, with no center marker and dragging on the left mouse button.
 */
using System.Windows.Input;
using GMap.NET;
using GMap.NET.WindowsPresentation;

namespace MapControl
{
    public class MapControler : GMapControl
    {
        public MapControler()
        {
            MinZoom = 5;
            MaxZoom = 22;
            Zoom = 17;
            Position = new PointLatLng(47.7540, 9.5750);
            ShowCenter = false;
            DragButton = MouseButton.Left;
        }
    }
}
