namespace PortalClient.DüngeportalV3_BisDez {
    using Newtonsoft.Json;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzHandelsMinDuengerContainer : BilanzAbstractHandelsDuengerContainer {
        
        [Newtonsoft.Json.JsonPropertyAttribute("caoGehalt", Required=Newtonsoft.Json.Required.DisallowNull, NullValueHandling=Newtonsoft.Json.NullValueHandling.Ignore)]
        public double CaoGehalt { get; set; }
        
        
        public new string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public new static BilanzHandelsMinDuengerContainer FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzHandelsMinDuengerContainer>(data);
        }
    }
}
