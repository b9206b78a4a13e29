namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzZuschlaegeResponse {
        
        [Newtonsoft.Json.JsonPropertyAttribute("flaecheN", NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? FlaecheN { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("flaecheP", NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? FlaecheP { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("verlustN", NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? VerlustN { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("zuschlagP", NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? ZuschlagP { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzZuschlaegeResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzZuschlaegeResponse>(data);
        }
    }
}
