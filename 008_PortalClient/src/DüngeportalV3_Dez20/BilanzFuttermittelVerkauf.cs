namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzFuttermittelVerkauf : BilanzFuttermittel 
    {
        [JsonProperty("grobfutter", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public bool Grobfutter { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzFuttermittelVerkauf FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzFuttermittelVerkauf>(data);
        }
    }
}
