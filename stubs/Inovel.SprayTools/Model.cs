// Plain stand-in for the sprayer-cloud SDK's data models (Inovel.SprayTools.Web.Model):
// only the members the program reads and writes.
using System;
using System.Collections.Generic;

namespace Inovel.SprayTools.Web.Model
{
    public class ModelClient
    {
        public Guid? Id { get; set; }
        public string Name { get; set; }
    }

    public class ModelOperator
    {
        public ModelOperator(bool? LoadedFromServer = null, string Roleidentifier = null, Guid? Id = null, string Name = null)
        {
            this.LoadedFromServer = LoadedFromServer; this.Roleidentifier = Roleidentifier; this.Id = Id; this.Name = Name;
        }
        public bool? LoadedFromServer { get; set; }
        public string Roleidentifier { get; set; }
        public Guid? Id { get; set; }
        public string Name { get; set; }
    }

    public class Field
    {
        public Field(bool? LoadedFromServer = null, Guid? Id = null, string Name = null, List<Variety> Varieties = null)
        {
            this.LoadedFromServer = LoadedFromServer; this.Id = Id; this.Name = Name; this.Varieties = Varieties;
        }
        public bool? LoadedFromServer { get; set; }
        public Guid? Id { get; set; }
        public string Name { get; set; }
        public List<Variety> Varieties { get; set; }
    }

    public class Variety
    {
        public Variety(bool? LoadedFromServer = null, Dictionary<string, string> AdditionalAttributes = null, Guid? Id = null, long? Version = null, double? LaneWidth = null, string Name = null, double? FieldArea = null)
        {
            this.LoadedFromServer = LoadedFromServer; this.AdditionalAttributes = AdditionalAttributes; this.Id = Id; this.Version = Version;
            this.LaneWidth = LaneWidth; this.Name = Name; this.FieldArea = FieldArea;
        }
        public bool? LoadedFromServer { get; set; }
        public Dictionary<string, string> AdditionalAttributes { get; set; }
        public Guid? Id { get; set; }
        public long? Version { get; set; }
        public double? LaneWidth { get; set; }
        public string Name { get; set; }
        public double? FieldArea { get; set; }
        /// <summary>Outline as a GeoJSON feature.</summary>
        public string GeoData { get; set; }
    }

    public class Job
    {
        public Guid? Id { get; set; }
        public string Name { get; set; }
    }

    public class JobSpray
    {
        public Guid? Id { get; set; }
    }

    public class JournalSummaryEntry
    {
        public Guid? Id { get; set; }
    }

    public class Manufacturer
    {
        public Guid? Id { get; set; }
        public string CompanyName { get; set; }
    }

    public class Device
    {
        public Guid? Id { get; set; }
        public string Name { get; set; }
    }

    public class DeviceConfiguration
    {
        public int MaxPressure { get; set; }
    }

    public class NozzleConfiguration
    {
        public Guid? Id { get; set; }
        public string Name { get; set; }
    }

    public class Nozzle
    {
        public Nozzle(string Name = null, bool Custom = false, Guid? GroupId = null, Guid? Id = null, string Manufacturer = null, int? Type = null, DateTime? UpdatedOn = null, long? Version = null)
        {
            this.Name = Name; this.Custom = Custom; this.GroupId = GroupId; this.Id = Id; this.Manufacturer = Manufacturer;
            this.Type = Type; this.UpdatedOn = UpdatedOn; this.Version = Version;
        }
        public string Name { get; set; }
        public bool Custom { get; set; }
        public Guid? GroupId { get; set; }
        public Guid? Id { get; set; }
        public string Manufacturer { get; set; }
        public int? Type { get; set; }
        public DateTime? UpdatedOn { get; set; }
        public long? Version { get; set; }
        public string ColorCode { get; set; }
    }

    public class SprayProgram
    {
        public Guid? Id { get; set; }
        public string Name { get; set; }
    }
}
