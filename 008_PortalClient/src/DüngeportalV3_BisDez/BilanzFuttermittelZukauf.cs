namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzFuttermittelZukauf : BilanzFuttermittel 
    {
        public new string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static new BilanzFuttermittelZukauf FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzFuttermittelZukauf>(data);
        }
    }
}
