namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzGrobfutterAnteil 
    {
        [Newtonsoft.Json.JsonProperty("ackerfutter", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ackerfutter { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzGrobfutterAnteil FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteil>(data);
        }
    }
}
