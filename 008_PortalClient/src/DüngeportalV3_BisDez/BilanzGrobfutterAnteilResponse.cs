namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzGrobfutterAnteilResponse {
        
        [Newtonsoft.Json.JsonPropertyAttribute("partN", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteilPartResponse PartN { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("partP", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteilPartResponse PartP { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("partK", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteilPartResponse PartK { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzGrobfutterAnteilResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteilResponse>(data);
        }
    }
}
