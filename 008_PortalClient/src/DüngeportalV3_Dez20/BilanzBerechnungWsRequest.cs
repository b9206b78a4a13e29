namespace PortalClient.DüngeportalV3_Dez20
{
    using System.Collections.Generic;
    using Newtonsoft.Json;

    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzBerechnungWsRequest : AbstractRequest
    {
        [JsonProperty("fremdwasserBiogas", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int FremdwasserBiogas { get; set; }

        [JsonProperty("fremdwasserTierhaltung", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int FremdwasserTierhaltung { get; set; }

        [JsonProperty("grossvieheinheit", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public double Grossvieheinheit { get; set; }

        [JsonProperty("zuschlaegeAnrechnung", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public int ZuschlaegeAnrechnung { get; set; }

        [JsonProperty("bilanzMehrjaehrig", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public BilanzMehrjaehrig BilanzMehrjaehrig { get; set; }

        [JsonProperty("grobfutterAnteil", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteil GrobfutterAnteil { get; set; }

        [JsonProperty("grobfutterEingabe", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzGrobfutterEingabe> GrobfutterEingabe { get; set; }

        [JsonProperty("bilanzConfig", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public BilanzConfig BilanzConfig { get; set; }

        [JsonProperty("biogasanlagen", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzBiogasanlage> Biogasanlagen { get; set; }

        [JsonProperty("futtermittelzukaufe", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzFuttermittelZukauf> Futtermittelzukaufe { get; set; }

        [JsonProperty("futtermittelverkaufe", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzFuttermittelVerkauf> Futtermittelverkaufe { get; set; }

        [JsonProperty("saatgutzukaufe", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzSaatgut> Saatgutzukaufe { get; set; }

        [JsonProperty("saatgutverkaufe", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzSaatgut> Saatgutverkaufe { get; set; }

        [JsonProperty("tierbestand", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzTierbestand> Tierbestand { get; set; }

        [JsonProperty("nLieferung", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public BilanzNLieferung NLieferung { get; set; }

        [JsonProperty("pflanzenbau", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzPflanzenbau> Pflanzenbau { get; set; }

        [JsonProperty("pflanzenbauGrobfutter", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzPflanzenbauGrobfutter> PflanzenbauGrobfutter { get; set; }

        [JsonProperty("milch", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzMilch> Milch { get; set; }

        [JsonProperty("tierischesProdukt", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzTierischesProdukt> TierischesProdukt { get; set; }

        [JsonProperty("tierischesProduktMitSchlachtgewicht", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzTierischesProduktMitSchlachtgewicht> TierischesProduktMitSchlachtgewicht { get; set; }

        [JsonProperty("tierzukauf", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzTierzukauf> Tierzukauf { get; set; }

        [JsonProperty("sonderkulturen", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzSonderkultur> Sonderkulturen { get; set; }

        [JsonProperty("zuschlaegeNsv", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzZuschlag> ZuschlaegeNsv { get; set; }

        [JsonProperty("zuschlaegeSsb", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzZuschlag> ZuschlaegeSsb { get; set; }

        [JsonProperty("verkaufPflProdukte", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzVerkaufPflProdukte> VerkaufPflProdukte { get; set; }

        [JsonProperty("mineralduengerAufnahme", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzMineralduengerAufnahme> MineralduengerAufnahme { get; set; }

        [JsonProperty("mineralduengerAbgabe", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzMineralduengerAbgabe> MineralduengerAbgabe { get; set; }

        [JsonProperty("orgduengerAufnahme", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzOrgduengerAufnahme> OrgduengerAufnahme { get; set; }

        [JsonProperty("orgduengerAbgabe", Required = Required.DisallowNull, NullValueHandling = NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzOrgduengerAbgabe> OrgduengerAbgabe { get; set; }

        public string ToJson()
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzBerechnungWsRequest FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzBerechnungWsRequest>(data);
        }
    }
}
