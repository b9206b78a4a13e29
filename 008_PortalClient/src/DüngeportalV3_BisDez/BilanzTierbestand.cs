namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzTierbestand 
    {
        [Newtonsoft.Json.JsonProperty("tierartCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string TierartCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("mittlererJahresbestand", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MittlererJahresbestand { get; set; }
        
        [Newtonsoft.Json.JsonProperty("haltungsverfahrenCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string HaltungsverfahrenCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("verwendungInBioagsanlage", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VerwendungInBioagsanlage { get; set; }
        
        [Newtonsoft.Json.JsonProperty("weidetage", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Weidetage { get; set; }
        
        [Newtonsoft.Json.JsonProperty("weidestunden", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Weidestunden { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzTierbestand FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierbestand>(data);
        }
    }
}
