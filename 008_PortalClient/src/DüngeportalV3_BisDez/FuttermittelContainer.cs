namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class FuttermittelContainer 
    {
        [Newtonsoft.Json.JsonProperty("bezeichnung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bezeichnung { get; set; }
        
        [Newtonsoft.Json.JsonProperty("trockensubstanz", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Trockensubstanz { get; set; }
        
        [Newtonsoft.Json.JsonProperty("gaerresteFaktor", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double GaerresteFaktor { get; set; }
        
        [Newtonsoft.Json.JsonProperty("p2o5Gehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double P2o5Gehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("k2oGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double K2oGehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("mgoGhelalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MgoGhelalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("nGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double NGehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("caoGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double CaoGehalt { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static FuttermittelContainer FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<FuttermittelContainer>(data);
        }
    }
}
