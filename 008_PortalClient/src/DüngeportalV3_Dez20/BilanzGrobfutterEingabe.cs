namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzGrobfutterEingabe 
    {
        [JsonProperty("futtermittelCode", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public string FuttermittelCode { get; set; }

        [JsonProperty("nutzungGrobfutterCode", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public string NutzungGrobfutterCode { get; set; }

        [JsonProperty("menge", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double Menge { get; set; }

        [JsonProperty("futtermittel", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public FuttermittelContainer Futtermittel { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzGrobfutterEingabe FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterEingabe>(data);
        }
    }
}
