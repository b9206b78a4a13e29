namespace PortalClient.DüngeportalV3_Dez20 {
    using System.Net.Http;
    using System.Net.Http.Headers;
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class NBerechnungWsResponse : AbstractResponse {
        
        [Newtonsoft.Json.JsonPropertyAttribute("nObergrenze", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? NObergrenze { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("nEmpfehlung", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? NEmpfehlung { get; set; }
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static NBerechnungWsResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<NBerechnungWsResponse>(data);
        }
    }
}
