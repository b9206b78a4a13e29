/*
 * Holds a map position, a Datenmodel.Punkt, a Von–Bis time span, a Dauer text and an untyped Id.
 */
using Datenmodel;
using GMap.NET;
using System;

namespace MapControl
{
    public  class PositionZeitSpanne
    {
        public PointLatLng MapPoint { get; set; }

        public Datenmodel.Punkt Point;

        public DateTime Von;

        public DateTime Bis;

        public string Dauer { get; set; }
        public object Id;


    }
}
