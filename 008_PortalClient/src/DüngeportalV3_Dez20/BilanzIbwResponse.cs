namespace PortalClient.DüngeportalV3_Dez20
{
    #pragma warning disable // Disable all warnings

    using System = global::System;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class BilanzResponseZeile 
    {
        [Newtonsoft.Json.JsonProperty("type", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Type { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nbrutto", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Nbrutto { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nlager", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Nlager { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nfeldGes", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int NfeldGes { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nfeldHa", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int NfeldHa { get; set; }
    
        [Newtonsoft.Json.JsonProperty("phosphorOxidGes", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int PhosphorOxidGes { get; set; }
    
        [Newtonsoft.Json.JsonProperty("phosphorOxidHa", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int PhosphorOxidHa { get; set; }
    
        [Newtonsoft.Json.JsonProperty("kaliumOxidGes", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int KaliumOxidGes { get; set; }
    
        [Newtonsoft.Json.JsonProperty("kaliumOxidHa", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int KaliumOxidHa { get; set; }
    
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzResponseZeile FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzResponseZeile>(data);
        }
    
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class BilanzIbwResponse 
    {
        [Newtonsoft.Json.JsonProperty("ibwZulaessigerNUeberschuss", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwZulaessigerNUeberschuss { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwNVerlusteStall", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwNVerlusteStall { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwNVerlusteLagerungSubstrate", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwNVerlusteLagerungSubstrate { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwNVerlusteLagerungRueckstaende", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwNVerlusteLagerungRueckstaende { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwNVerlusteAufbringung", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwNVerlusteAufbringung { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwNVerlusteAufbringungAufgenommen", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwNVerlusteAufbringungAufgenommen { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwNVerlusteLagerungGrobfutter", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwNVerlusteLagerungGrobfutter { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwNVerlusteWeidehaltung", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwNVerlusteWeidehaltung { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwBilanzwert", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwBilanzwert { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ibwMaxBilanzwert", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzIbwZeileResponse> IbwMaxBilanzwert { get; set; }
    
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzIbwResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzIbwResponse>(data);
        }
    
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class BilanzIbwZeileResponse 
    {
        [Newtonsoft.Json.JsonProperty("beschreibung", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Beschreibung { get; set; }
    
        [Newtonsoft.Json.JsonProperty("konstante", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Konstante { get; set; }
    
        [Newtonsoft.Json.JsonProperty("value1", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Value1 { get; set; }
    
        [Newtonsoft.Json.JsonProperty("value2", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Value2 { get; set; }
    
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzIbwZeileResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzIbwZeileResponse>(data);
        }
    
    }
}
