namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMehrjaehrig 
    {
        [JsonProperty("nx-1", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Nx1 { get; set; }

        [JsonProperty("nx-2", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Nx2 { get; set; }

        [JsonProperty("px-1", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Px1 { get; set; }

        [JsonProperty("px-2", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Px2 { get; set; }

        [JsonProperty("px-3", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Px3 { get; set; }

        [JsonProperty("px-4", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Px4 { get; set; }

        [JsonProperty("px-5", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int Px5 { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzMehrjaehrig FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMehrjaehrig>(data);
        }
    }
}
