namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMehrjaehrigResponse {
        
        [Newtonsoft.Json.JsonPropertyAttribute("durchschnittN", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double DurchschnittN { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("durchschnittP", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double DurchschnittP { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzMehrjaehrigResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMehrjaehrigResponse>(data);
        }
    }
}
