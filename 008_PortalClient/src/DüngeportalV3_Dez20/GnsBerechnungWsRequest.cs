namespace PortalClient.DüngeportalV3_Dez20 {
    using System;
    
    using System.Net.Http;
    using System.Net.Http.Headers;
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class GnsBerechnungWsRequest : AbstractRequest {
        
        [Newtonsoft.Json.JsonPropertyAttribute("vorfruchtKulturCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string VorfruchtKulturCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("vorfruchtErtrag", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double VorfruchtErtrag { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("ertragsdurchschnitt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertragsdurchschnitt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("gemarkungsnummer", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Gemarkungsnummer { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("beprobungsdatum", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        [Newtonsoft.Json.JsonConverter(typeof(DateFormatConverter))]
        public System.DateTimeOffset Beprobungsdatum { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("schlagname", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagname { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("schlagnummer", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagnummer { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("schlaggroesse", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlaggroesse { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("pGehalt", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? PGehalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("pGehaltsklasse", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string PGehaltsklasse { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("kGehalt", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? KGehalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("kGehaltsklasse", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KGehaltsklasse { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("mgGehalt", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? MgGehalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("mgGehaltsklasse", Required=Newtonsoft.Json.Required.Default, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string MgGehaltsklasse { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("resteAbgefahren", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool ResteAbgefahren { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("humusgehalt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Humusgehalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("phWert", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double PhWert { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("bodenart", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bodenart { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("duenger", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public DuengerContainer Duenger { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("erdbeerResteAbgefahren", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool ErdbeerResteAbgefahren { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("eigenanalyseWertP", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertP { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("eigenanalyseWertK", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertK { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("eigenanalyseWertMg", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertMg { get; set; }
        
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static GnsBerechnungWsRequest FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<GnsBerechnungWsRequest>(data);
        }
    }
}
