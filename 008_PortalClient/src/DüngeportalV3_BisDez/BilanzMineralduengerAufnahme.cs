namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMineralduengerAufnahme {
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengerCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string DuengerCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("mengeAufgenommen", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MengeAufgenommen { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("mengeAusgebracht", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MengeAusgebracht { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengerContainer", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzHandelsMinDuengerContainer DuengerContainer { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzMineralduengerAufnahme FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMineralduengerAufnahme>(data);
        }
    }
}
