namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzSonderkultur {
        
        [Newtonsoft.Json.JsonPropertyAttribute("kulturCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("nutzungCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NutzungCode { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("gemuesekultur", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Gemuesekultur { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("flaeche", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Flaeche { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("ertrag", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertrag { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("verwendungInBiogasanlage", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VerwendungInBiogasanlage { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("unvermeidlicherNUeberschuss", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool UnvermeidlicherNUeberschuss { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("phosphorZuschlag", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool PhosphorZuschlag { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzSonderkultur FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzSonderkultur>(data);
        }
    }
}
