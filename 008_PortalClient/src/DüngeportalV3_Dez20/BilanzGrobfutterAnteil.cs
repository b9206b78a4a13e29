namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzGrobfutterAnteil 
    {
        [JsonProperty("ackerfutter", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double Ackerfutter { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzGrobfutterAnteil FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteil>(data);
        }
    }
}
