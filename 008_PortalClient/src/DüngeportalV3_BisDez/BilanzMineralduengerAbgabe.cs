namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMineralduengerAbgabe {
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengerCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string DuengerCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("menge", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengerContainer", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzHandelsMinDuengerContainer DuengerContainer { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzMineralduengerAbgabe FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMineralduengerAbgabe>(data);
        }
    }
}
