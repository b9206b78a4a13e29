namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzVerkaufPflProdukte {
        
        [Newtonsoft.Json.JsonPropertyAttribute("kulturCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("futtermittelCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string FuttermittelCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("menge", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("trockensubstanz", NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Trockensubstanz { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzVerkaufPflProdukte FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzVerkaufPflProdukte>(data);
        }
    }
}
