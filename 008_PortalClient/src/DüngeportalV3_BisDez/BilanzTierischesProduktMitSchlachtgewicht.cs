namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzTierischesProduktMitSchlachtgewicht : BilanzAbstractTierischesProdukt {
        
        [Newtonsoft.Json.JsonPropertyAttribute("schlachtgewicht", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlachtgewicht { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("ausschlachtung", NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Ausschlachtung { get; set; }
        
        
        public new string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public new static BilanzTierischesProduktMitSchlachtgewicht FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierischesProduktMitSchlachtgewicht>(data);
        }
    }
}
