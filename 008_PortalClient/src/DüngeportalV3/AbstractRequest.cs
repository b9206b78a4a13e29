namespace PortalClient.DüngeportalV3
{
    using System = global::System;

    /// <summary>
    /// Base of the N, GNS and balance requests. The balance request leaves the crop code empty,
    /// so it is omitted rather than required.
    /// </summary>
    public class AbstractRequest
    {
        [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }

        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static AbstractRequest FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<AbstractRequest>(data);
        }
    }

    /// <summary>
    /// One fertiliser application of an N or GNS request. NTags carries the portal's tag names
    /// (JAHR_1 … JAHR_3, KOMPOST, ORG_DUENGER) as text.
    /// </summary>
    public class DuengerContainer
    {
        [Newtonsoft.Json.JsonProperty("code", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Code { get; set; }

        [Newtonsoft.Json.JsonProperty("einheit", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Einheit { get; set; }

        [Newtonsoft.Json.JsonProperty("naehrstoffEinheit", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NaehrstoffEinheit { get; set; }

        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }

        [Newtonsoft.Json.JsonProperty("eigenanalyse", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Eigenanalyse { get; set; }

        [Newtonsoft.Json.JsonProperty("mindestwirksamkeit", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Mindestwirksamkeit { get; set; }

        [Newtonsoft.Json.JsonProperty("nTags", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<string> NTags { get; set; }

        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static DuengerContainer FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<DuengerContainer>(data);
        }
    }

    /// <summary>
    /// One error or note of a response: Source names the request field, e.g. "[request.ertrag]".
    /// </summary>
    public class ErrorDetails
    {
        [Newtonsoft.Json.JsonProperty("source", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Source { get; set; }

        [Newtonsoft.Json.JsonProperty("message", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Message { get; set; }

        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static ErrorDetails FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<ErrorDetails>(data);
        }
    }

    /// <summary>
    /// One entry of a reference list (crop, district, fertiliser …): its key and its named values.
    /// </summary>
    public class Referenzdatum
    {
        [Newtonsoft.Json.JsonProperty("key", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Key { get; set; }

        [Newtonsoft.Json.JsonProperty("eigenschaften", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.IDictionary<string, string> Eigenschaften { get; set; }

        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static Referenzdatum FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<Referenzdatum>(data);
        }
    }

    /// <summary>
    /// Dates such as Beprobungsdatum go over the wire as "yyyy-MM-dd".
    /// </summary>
    public class DateFormatConverter : Newtonsoft.Json.Converters.IsoDateTimeConverter
    {
        public DateFormatConverter()
        {
            DateTimeFormat = "yyyy-MM-dd";
        }
    }

    public class BilanzResponseZeile : DüngeportalV3_Dez20.BilanzResponseZeile { }

    public class BilanzIbwResponse : DüngeportalV3_Dez20.BilanzIbwResponse { }
}
