namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzTierzukauf : BilanzAbstractTierischesProdukt {
        
        [Newtonsoft.Json.JsonPropertyAttribute("menge", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
        
        
        public new string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public new static BilanzTierzukauf FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierzukauf>(data);
        }
    }
}
