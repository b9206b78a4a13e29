namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzHandelsOrgDuengerContainer : BilanzAbstractHandelsDuengerContainer {
        
        [Newtonsoft.Json.JsonPropertyAttribute("duengerCode", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string DuengerCode { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("ammoniumGehalt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double AmmoniumGehalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("tsGehalt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double TsGehalt { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("nTiere", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public int NTiere { get; set; }
        
        [Newtonsoft.Json.JsonPropertyAttribute("beprobungsdzatum", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Beprobungsdzatum { get; set; }
        
        
        public new string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public new static BilanzHandelsOrgDuengerContainer FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzHandelsOrgDuengerContainer>(data);
        }
    }
}
