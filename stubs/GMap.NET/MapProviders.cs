// Stand-in for GMap.NET (GMap.NET.MapProviders), written from the calls of 006_MapControl and
// 007_MapViewer. Each provider keeps the Id the library gives it, because the program stores the
// chosen provider's Id in the user settings. No tiles are fetched.
using System;

namespace GMap.NET.MapProviders
{
    /// <summary>
    /// In GMap.NET, Id and Name are abstract properties that each provider overrides, and the base
    /// class also carries the projection, zoom limits and tile loading. Here the base only stores
    /// the Id and Name given to the constructor.
    /// </summary>
    public abstract class GMapProvider
    {
        protected GMapProvider(string id, string name)
        {
            Id = new Guid(id);
            Name = name;
        }

        public Guid Id { get; }
        public string Name { get; }
        public override string ToString() => Name;
    }

    public sealed class GoogleMapProvider : GMapProvider
    {
        public static readonly GoogleMapProvider Instance = new GoogleMapProvider();
        private GoogleMapProvider() : base("D7287DA0-A7FF-405F-8166-B6BAF26D066C", "GoogleMap") { }
    }

    public sealed class GoogleTerrainMapProvider : GMapProvider
    {
        public static readonly GoogleTerrainMapProvider Instance = new GoogleTerrainMapProvider();
        private GoogleTerrainMapProvider() : base("A42EDF2E-63C5-4967-9DBF-4EFB3AF7BC11", "GoogleTerrainMap") { }
    }

    public sealed class GoogleSatelliteMapProvider : GMapProvider
    {
        public static readonly GoogleSatelliteMapProvider Instance = new GoogleSatelliteMapProvider();
        private GoogleSatelliteMapProvider() : base("9CB89D76-67E9-47CF-8137-B9EE9FC46388", "GoogleSatelliteMap") { }
    }

    public sealed class GoogleHybridMapProvider : GMapProvider
    {
        public static readonly GoogleHybridMapProvider Instance = new GoogleHybridMapProvider();
        private GoogleHybridMapProvider() : base("B076C255-6D12-4466-AAE0-4A73D20A7E6A", "GoogleHybridMap") { }
    }

    public sealed class BingMapProvider : GMapProvider
    {
        public static readonly BingMapProvider Instance = new BingMapProvider();
        private BingMapProvider() : base("D0CEB371-F10A-4E12-A2C1-DF617D6674A8", "BingMap") { }
    }

    public sealed class BingSatelliteMapProvider : GMapProvider
    {
        public static readonly BingSatelliteMapProvider Instance = new BingSatelliteMapProvider();
        private BingSatelliteMapProvider() : base("3AC742DD-966B-4CFB-B67D-33E7F82F2D37", "BingSatelliteMap") { }
    }

    public sealed class BingHybridMapProvider : GMapProvider
    {
        public static readonly BingHybridMapProvider Instance = new BingHybridMapProvider();
        private BingHybridMapProvider() : base("94E2FCB4-CAAC-45EA-A1F9-8147C4B14970", "BingHybridMap") { }
    }

    public sealed class OpenCycleLandscapeMapProvider : GMapProvider
    {
        public static readonly OpenCycleLandscapeMapProvider Instance = new OpenCycleLandscapeMapProvider();
        private OpenCycleLandscapeMapProvider() : base("BDBAA939-6597-4D87-8F4F-261C49E35F56", "OpenCycleLandscapeMap") { }
    }

    public sealed class OpenCycleTransportMapProvider : GMapProvider
    {
        public static readonly OpenCycleTransportMapProvider Instance = new OpenCycleTransportMapProvider();
        private OpenCycleTransportMapProvider() : base("AF66DF88-AD25-43A9-8F82-56FCA49A748A", "OpenCycleTransportMap") { }
    }

    public sealed class WikiMapiaMapProvider : GMapProvider
    {
        public static readonly WikiMapiaMapProvider Instance = new WikiMapiaMapProvider();
        private WikiMapiaMapProvider() : base("7974022B-1AA6-41F1-8D01-F49940E4B48C", "WikiMapiaMap") { }
    }

    public sealed class ArcGIS_StreetMap_World_2D_MapProvider : GMapProvider
    {
        public static readonly ArcGIS_StreetMap_World_2D_MapProvider Instance = new ArcGIS_StreetMap_World_2D_MapProvider();
        private ArcGIS_StreetMap_World_2D_MapProvider() : base("00BF56D4-4B48-4939-9B11-575BBBE4A718", "ArcGIS_StreetMap_World_2D_Map") { }
    }

    public sealed class ArcGIS_World_Street_MapProvider : GMapProvider
    {
        public static readonly ArcGIS_World_Street_MapProvider Instance = new ArcGIS_World_Street_MapProvider();
        private ArcGIS_World_Street_MapProvider() : base("E1FACDF6-E535-4D69-A49F-12B623A467A9", "ArcGIS_World_Street_Map") { }
    }

    public sealed class ArcGIS_World_Topo_MapProvider : GMapProvider
    {
        public static readonly ArcGIS_World_Topo_MapProvider Instance = new ArcGIS_World_Topo_MapProvider();
        private ArcGIS_World_Topo_MapProvider() : base("E0354A49-7447-4C9A-814F-A68565ED834B", "ArcGIS_World_Topo_Map") { }
    }
}
