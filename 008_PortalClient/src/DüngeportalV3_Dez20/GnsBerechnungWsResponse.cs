namespace PortalClient.DüngeportalV3_Dez20 {
    using System.Net.Http;
    using System.Net.Http.Headers;
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class GnsBerechnungWsResponse : AbstractResponse {
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfP", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfP { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("abfuhrP", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrP { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfK", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfK { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("abfuhrK", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrK { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfMg", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfMg { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("abfuhrMg", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrMg { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfPOrg", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfPOrg { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfKOrg", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfKOrg { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfMgOrg", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfMgOrg { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("kalkbedarf", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Kalkbedarf { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("kalkMax", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? KalkMax { get; set; }
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static GnsBerechnungWsResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<GnsBerechnungWsResponse>(data);
        }
    }
}
