namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzGrobfutterAnteilPartResponse {
        
        [Newtonsoft.Json.JsonPropertyAttribute("aufnahme", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Aufnahme { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("aufnahmeMitFaktor", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int AufnahmeMitFaktor { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("zukauf", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Zukauf { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("verkauf", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Verkauf { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("biogasanlage", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Biogasanlage { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("andereVerwendung", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int AndereVerwendung { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("ertrag", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Ertrag { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzGrobfutterAnteilPartResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteilPartResponse>(data);
        }
    }
}
