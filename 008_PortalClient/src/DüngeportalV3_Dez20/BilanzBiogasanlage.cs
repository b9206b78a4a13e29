namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzBiogasanlage 
    {
        [JsonProperty("kulturCode", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public string KulturCode { get; set; }

        [JsonProperty("futtermittelCode", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public string FuttermittelCode { get; set; }

        [JsonProperty("menge", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double Menge { get; set; }

        [JsonProperty("trockensubstanz", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double Trockensubstanz { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzBiogasanlage FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzBiogasanlage>(data);
        }
    }
}
