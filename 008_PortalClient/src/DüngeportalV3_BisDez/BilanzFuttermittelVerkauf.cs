namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzFuttermittelVerkauf : BilanzFuttermittel 
    {
        [Newtonsoft.Json.JsonProperty("grobfutter", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Grobfutter { get; set; }
    
        public new string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static new BilanzFuttermittelVerkauf FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzFuttermittelVerkauf>(data);
        }
    }
}
