namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzZuschlag {
        
        [Newtonsoft.Json.JsonPropertyAttribute("nFeld", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int NFeld { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("p2o5", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int P2o5 { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("k2o", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int K2o { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("begruendung", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Begruendung { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzZuschlag FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzZuschlag>(data);
        }
    }
}
