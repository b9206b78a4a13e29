namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzPflanzenbauGrobfutter {
        
        [Newtonsoft.Json.JsonPropertyAttribute("kulturCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("nutzungCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NutzungCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("flaeche", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Flaeche { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzPflanzenbauGrobfutter FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzPflanzenbauGrobfutter>(data);
        }
    }
}
