namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzAbstractTierischesProdukt {
        
        [Newtonsoft.Json.JsonPropertyAttribute("tierischesProduktCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string TierischesProduktCode { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzAbstractTierischesProdukt FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzAbstractTierischesProdukt>(data);
        }
    }
}
