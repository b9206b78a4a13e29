namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMehrjaehrig 
    {
        [Newtonsoft.Json.JsonProperty("nx-1", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Nx1 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("nx-2", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Nx2 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("px-1", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Px1 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("px-2", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Px2 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("px-3", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Px3 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("px-4", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Px4 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("px-5", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Px5 { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzMehrjaehrig FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMehrjaehrig>(data);
        }
    }
}
