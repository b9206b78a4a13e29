namespace PortalClient.DüngeportalV3_Dez20
{
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class FuttermittelContainer 
    {
        [JsonProperty("bezeichnung", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public string Bezeichnung { get; set; }

        [JsonProperty("trockensubstanz", Required = Required.Default, NullValueHandling = NullValueHandling.Ignore)]
        public double? Trockensubstanz { get; set; }

        [JsonProperty("gaerresteFaktor", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double GaerresteFaktor { get; set; }

        [JsonProperty("p2o5Gehalt", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double P2o5Gehalt { get; set; }

        [JsonProperty("k2oGehalt", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double K2oGehalt { get; set; }

        [JsonProperty("mgoGhelalt", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double MgoGhelalt { get; set; }

        [JsonProperty("nGehalt", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double NGehalt { get; set; }

        [JsonProperty("caoGehalt", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double CaoGehalt { get; set; }
        
        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static FuttermittelContainer FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<FuttermittelContainer>(data);
        }
    }
}
