namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzNLieferung 
    {
        [JsonProperty("flaecheLegumLt5", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double FlaecheLegumLt5 { get; set; }

        [JsonProperty("flaecheLegum5To10", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double FlaecheLegum5To10 { get; set; }

        [JsonProperty("flaecheLegum10To20", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double FlaecheLegum10To20 { get; set; }

        [JsonProperty("flaecheLegumGt20", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double FlaecheLegumGt20 { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzNLieferung FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzNLieferung>(data);
        }
    }
}
