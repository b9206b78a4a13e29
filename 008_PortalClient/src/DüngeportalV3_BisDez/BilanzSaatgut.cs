namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzSaatgut 
    {
        [Newtonsoft.Json.JsonProperty("saatgutCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string SaatgutCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzSaatgut FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzSaatgut>(data);
        }
    }
}
