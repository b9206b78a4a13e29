namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzPflanzenbau 
    {
        [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("nutzungCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NutzungCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("flaeche", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Flaeche { get; set; }
        
        [Newtonsoft.Json.JsonProperty("ertrag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertrag { get; set; }
        
        [Newtonsoft.Json.JsonProperty("tsGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double TsGehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("biogas", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Biogas { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzPflanzenbau FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzPflanzenbau>(data);
        }
    }
}
