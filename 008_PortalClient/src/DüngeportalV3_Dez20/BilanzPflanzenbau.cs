namespace PortalClient.DüngeportalV3_Dez20
{
	using Newtonsoft.Json;

	[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
	public class BilanzPflanzenbau
	{
		[JsonProperty("kulturCode", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
		public string KulturCode { get; set; }

		[JsonProperty("nutzungCode", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
		public string NutzungCode { get; set; }

		[JsonProperty("flaeche", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
		public double Flaeche { get; set; }

		[JsonProperty("ertrag", Required = Required.Default, NullValueHandling = NullValueHandling.Ignore)]
		public double? Ertrag { get; set; }

		[JsonProperty("tsGehalt", Required = Required.Default, NullValueHandling = NullValueHandling.Ignore)]
		public double? TsGehalt { get; set; }

		[JsonProperty("biogas", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
		public bool Biogas { get; set; }

		public string ToJson()
		{
			return Newtonsoft.Json.JsonConvert.SerializeObject(this);
		}

		public static BilanzPflanzenbau FromJson(string data)
		{
			return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzPflanzenbau>(data);
		}
	}
}
