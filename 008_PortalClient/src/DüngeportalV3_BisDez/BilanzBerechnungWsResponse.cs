namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    using System.Collections.Generic;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzBerechnungWsResponse : AbstractResponse {
        
        [Newtonsoft.Json.JsonPropertyAttribute("pdfSsbData", NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public byte[] PdfSsbData { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("bilanzMehrjaehrigResponse", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzMehrjaehrigResponse BilanzMehrjaehrigResponse { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("grobfutterAnteilResponse", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteilResponse GrobfutterAnteilResponse { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("zuschlaegeResponse", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzZuschlaegeResponse ZuschlaegeResponse { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("bilanzResponseZeilen", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzResponseZeile> BilanzResponseZeilen { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("bilanzIbwResponse", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzIbwResponse BilanzIbwResponse { get; set; }
        
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzBerechnungWsResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzBerechnungWsResponse>(data);
        }
    }
}
