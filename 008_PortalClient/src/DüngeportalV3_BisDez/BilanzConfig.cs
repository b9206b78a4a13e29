namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzConfig 
    {
        [Newtonsoft.Json.JsonProperty("stoffstrombilanz", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Stoffstrombilanz { get; set; }
        
        [Newtonsoft.Json.JsonProperty("naehrstoffvergleich", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Naehrstoffvergleich { get; set; }
        
        [Newtonsoft.Json.JsonProperty("bilanzname", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bilanzname { get; set; }
        
        [Newtonsoft.Json.JsonProperty("kalenderjahr", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Kalenderjahr { get; set; }
        
        [Newtonsoft.Json.JsonProperty("bilanzjahr", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Bilanzjahr { get; set; }
        
        [Newtonsoft.Json.JsonProperty("stickstoffDeposition", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int StickstoffDeposition { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzConfig FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzConfig>(data);
        }
    }
}
