/*
 * Abstract GMap polygon base whose constructor gives the base class a new, empty point list.
 */
using System.Collections.Generic;
using GMap.NET;
using GMap.NET.WindowsPresentation;

namespace MapControl
{
    public abstract class BasePolygon : GMapPolygon
    {
        public BasePolygon() : base(new List<PointLatLng>())
        {
        }
    }
}
