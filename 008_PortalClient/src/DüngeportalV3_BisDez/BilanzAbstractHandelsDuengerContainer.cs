namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzAbstractHandelsDuengerContainer {
        
        [Newtonsoft.Json.JsonPropertyAttribute("name", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Name { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("p2o5Gehalt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double P2o5Gehalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("k2oGehalt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double K2oGehalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("mgoGhelalt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MgoGhelalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("nGehalt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double NGehalt { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzAbstractHandelsDuengerContainer FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzAbstractHandelsDuengerContainer>(data);
        }
    }
}
