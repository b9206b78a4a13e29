namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzNLieferung 
    {
        [Newtonsoft.Json.JsonProperty("flaecheLegumLt5", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double FlaecheLegumLt5 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("flaecheLegum5To10", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double FlaecheLegum5To10 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("flaecheLegum10To20", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double FlaecheLegum10To20 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("flaecheLegumGt20", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double FlaecheLegumGt20 { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzNLieferung FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzNLieferung>(data);
        }
    }
}
