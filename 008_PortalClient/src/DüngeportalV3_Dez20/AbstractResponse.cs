namespace PortalClient.DüngeportalV3_Dez20 {
    using System.Collections.Generic;
    
    using System.Net.Http;
    using System.Net.Http.Headers;
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class AbstractResponse {
        
        [Newtonsoft.Json.JsonPropertyAttribute("pdfData", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public byte[] PdfData { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("errorDetails", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<ErrorDetails> ErrorDetails { get; set; }
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static AbstractResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<AbstractResponse>(data);
        }
    }
}
