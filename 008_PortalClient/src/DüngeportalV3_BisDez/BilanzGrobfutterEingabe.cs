namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzGrobfutterEingabe 
    {
        [Newtonsoft.Json.JsonProperty("futtermittelCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string FuttermittelCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("nutzungGrobfutterCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NutzungGrobfutterCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
        
        [Newtonsoft.Json.JsonProperty("futtermittel", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public FuttermittelContainer Futtermittel { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzGrobfutterEingabe FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterEingabe>(data);
        }
    }
}
