namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzBiogasanlage 
    {
        [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("futtermittelCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string FuttermittelCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
        
        [Newtonsoft.Json.JsonProperty("trockensubstanz", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Trockensubstanz { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzBiogasanlage FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzBiogasanlage>(data);
        }
    }
}
