namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzConfig 
    {
        [JsonProperty("stoffstrombilanz", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public bool Stoffstrombilanz { get; set; }

        [JsonProperty("naehrstoffvergleich", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public bool Naehrstoffvergleich { get; set; }

        [JsonProperty("bilanzname", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public string Bilanzname { get; set; }

        [JsonProperty("kalenderjahr", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public bool Kalenderjahr { get; set; }

        [JsonProperty("bilanzjahr", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Bilanzjahr { get; set; }

        [JsonProperty("stickstoffDeposition", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int StickstoffDeposition { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzConfig FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzConfig>(data);
        }
    }
}
