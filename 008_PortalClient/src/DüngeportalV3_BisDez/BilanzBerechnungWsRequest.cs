namespace PortalClient.DüngeportalV3_BisDez {
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzBerechnungWsRequest : AbstractRequest
    {
        [Newtonsoft.Json.JsonProperty("fremdwasserBiogas", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int FremdwasserBiogas { get; set; }
        
        [Newtonsoft.Json.JsonProperty("fremdwasserTierhaltung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int FremdwasserTierhaltung { get; set; }
        
        [Newtonsoft.Json.JsonProperty("grossvieheinheit", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Grossvieheinheit { get; set; }
        
        [Newtonsoft.Json.JsonProperty("zuschlaegeAnrechnung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int ZuschlaegeAnrechnung { get; set; }
        
        [Newtonsoft.Json.JsonProperty("bilanzMehrjaehrig", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzMehrjaehrig BilanzMehrjaehrig { get; set; }
        
        [Newtonsoft.Json.JsonProperty("grobfutterAnteil", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteil GrobfutterAnteil { get; set; }
        
        [Newtonsoft.Json.JsonProperty("grobfutterEingabe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzGrobfutterEingabe> GrobfutterEingabe { get; set; }
        
        [Newtonsoft.Json.JsonProperty("bilanzConfig", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzConfig BilanzConfig { get; set; }
        
        [Newtonsoft.Json.JsonProperty("biogasanlagen", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzBiogasanlage> Biogasanlagen { get; set; }
        
        [Newtonsoft.Json.JsonProperty("futtermittelzukaufe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzFuttermittelZukauf> Futtermittelzukaufe { get; set; }
        
        [Newtonsoft.Json.JsonProperty("futtermittelverkaufe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzFuttermittelVerkauf> Futtermittelverkaufe { get; set; }
        
        [Newtonsoft.Json.JsonProperty("saatgutzukaufe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzSaatgut> Saatgutzukaufe { get; set; }
        
        [Newtonsoft.Json.JsonProperty("saatgutverkaufe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzSaatgut> Saatgutverkaufe { get; set; }
        
        [Newtonsoft.Json.JsonProperty("tierbestand", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzTierbestand> Tierbestand { get; set; }
        
        [Newtonsoft.Json.JsonProperty("nLieferung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzNLieferung NLieferung { get; set; }
        
        [Newtonsoft.Json.JsonProperty("pflanzenbau", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzPflanzenbau> Pflanzenbau { get; set; }
        
        [Newtonsoft.Json.JsonProperty("pflanzenbauGrobfutter", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzPflanzenbauGrobfutter> PflanzenbauGrobfutter { get; set; }
        
        [Newtonsoft.Json.JsonProperty("milch", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzMilch> Milch { get; set; }
        
        [Newtonsoft.Json.JsonProperty("tierischesProdukt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzTierischesProdukt> TierischesProdukt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("tierischesProduktMitSchlachtgewicht", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzTierischesProduktMitSchlachtgewicht> TierischesProduktMitSchlachtgewicht { get; set; }
        
        [Newtonsoft.Json.JsonProperty("tierzukauf", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzTierzukauf> Tierzukauf { get; set; }
        
        [Newtonsoft.Json.JsonProperty("sonderkulturen", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzSonderkultur> Sonderkulturen { get; set; }
        
        [Newtonsoft.Json.JsonProperty("zuschlaegeNsv", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzZuschlag> ZuschlaegeNsv { get; set; }
        
        [Newtonsoft.Json.JsonProperty("zuschlaegeSsb", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzZuschlag> ZuschlaegeSsb { get; set; }
        
        [Newtonsoft.Json.JsonProperty("verkaufPflProdukte", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzVerkaufPflProdukte> VerkaufPflProdukte { get; set; }
        
        [Newtonsoft.Json.JsonProperty("mineralduengerAufnahme", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzMineralduengerAufnahme> MineralduengerAufnahme { get; set; }
        
        [Newtonsoft.Json.JsonProperty("mineralduengerAbgabe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzMineralduengerAbgabe> MineralduengerAbgabe { get; set; }
        
        [Newtonsoft.Json.JsonProperty("orgduengerAufnahme", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzOrgduengerAufnahme> OrgduengerAufnahme { get; set; }
        
        [Newtonsoft.Json.JsonProperty("orgduengerAbgabe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzOrgduengerAbgabe> OrgduengerAbgabe { get; set; }
    
        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static BilanzBerechnungWsRequest FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzBerechnungWsRequest>(data);
        }
    }
}
