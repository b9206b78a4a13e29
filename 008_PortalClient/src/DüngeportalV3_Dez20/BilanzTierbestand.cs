namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzTierbestand 
    {
        [JsonProperty("tierartCode", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public string TierartCode { get; set; }

        [JsonProperty("mittlererJahresbestand", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double MittlererJahresbestand { get; set; }

        [JsonProperty("haltungsverfahrenCode", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public string HaltungsverfahrenCode { get; set; }

        [JsonProperty("verwendungInBioagsanlage", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public bool VerwendungInBioagsanlage { get; set; }

        [JsonProperty("weidetage", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Weidetage { get; set; }

        [JsonProperty("weidestunden", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Weidestunden { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzTierbestand FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierbestand>(data);
        }
    }
}
