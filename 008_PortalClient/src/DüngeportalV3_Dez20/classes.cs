namespace PortalClient.DüngeportalV3_Dez20
{
    using System = global::System;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzPflanzenbauGrobfutter 
    {
        [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nutzungCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NutzungCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("flaeche", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Flaeche { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzPflanzenbauGrobfutter FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzPflanzenbauGrobfutter>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzAbstractTierischesProdukt 
    {
        [Newtonsoft.Json.JsonProperty("tierischesProduktCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string TierischesProduktCode { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzAbstractTierischesProdukt FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzAbstractTierischesProdukt>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMilch : BilanzAbstractTierischesProdukt 
    {
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
    
        [Newtonsoft.Json.JsonProperty("eiweissgehalt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Eiweissgehalt { get; set; }
    
        public new string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzMilch FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMilch>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzTierischesProdukt : BilanzAbstractTierischesProdukt 
    {
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
    
        public new string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzTierischesProdukt FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierischesProdukt>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzTierischesProduktMitSchlachtgewicht : BilanzAbstractTierischesProdukt 
    {
        [Newtonsoft.Json.JsonProperty("schlachtgewicht", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlachtgewicht { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ausschlachtung", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Ausschlachtung { get; set; }
    
        public new string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzTierischesProduktMitSchlachtgewicht FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierischesProduktMitSchlachtgewicht>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzTierzukauf : BilanzAbstractTierischesProdukt 
    {
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
    
        public new string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzTierzukauf FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierzukauf>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzSonderkultur 
    {
        [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nutzungCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NutzungCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("gemuesekultur", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Gemuesekultur { get; set; }
    
        [Newtonsoft.Json.JsonProperty("flaeche", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Flaeche { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ertrag", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Ertrag { get; set; }
    
        [Newtonsoft.Json.JsonProperty("verwendungInBiogasanlage", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VerwendungInBiogasanlage { get; set; }
    
        [Newtonsoft.Json.JsonProperty("unvermeidlicherNUeberschuss", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool UnvermeidlicherNUeberschuss { get; set; }
    
        [Newtonsoft.Json.JsonProperty("phosphorZuschlag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool PhosphorZuschlag { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzSonderkultur FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzSonderkultur>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzZuschlag 
    {
        [Newtonsoft.Json.JsonProperty("nFeld", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int NFeld { get; set; }
    
        [Newtonsoft.Json.JsonProperty("p2o5", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int P2o5 { get; set; }
    
        [Newtonsoft.Json.JsonProperty("k2o", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int K2o { get; set; }
    
        [Newtonsoft.Json.JsonProperty("begruendung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Begruendung { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzZuschlag FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzZuschlag>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzVerkaufPflProdukte 
    {
        [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("futtermittelCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string FuttermittelCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
    
        [Newtonsoft.Json.JsonProperty("trockensubstanz", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Trockensubstanz { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzVerkaufPflProdukte FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzVerkaufPflProdukte>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMineralduengerAufnahme 
    {
        [Newtonsoft.Json.JsonProperty("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string DuengerCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("mengeAufgenommen", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MengeAufgenommen { get; set; }
    
        [Newtonsoft.Json.JsonProperty("mengeAusgebracht", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MengeAusgebracht { get; set; }
    
        [Newtonsoft.Json.JsonProperty("duengerContainer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzHandelsMinDuengerContainer DuengerContainer { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzMineralduengerAufnahme FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMineralduengerAufnahme>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMineralduengerAbgabe 
    {
        [Newtonsoft.Json.JsonProperty("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string DuengerCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
    
        [Newtonsoft.Json.JsonProperty("duengerContainer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzHandelsMinDuengerContainer DuengerContainer { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzMineralduengerAbgabe FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMineralduengerAbgabe>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzOrgduengerAufnahme 
    {
        [Newtonsoft.Json.JsonProperty("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string DuengerCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("biogas", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Biogas { get; set; }
    
        [Newtonsoft.Json.JsonProperty("mengeAufgenommen", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MengeAufgenommen { get; set; }
    
        [Newtonsoft.Json.JsonProperty("mengeAusgebracht", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MengeAusgebracht { get; set; }
    
        [Newtonsoft.Json.JsonProperty("duengerContainer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzHandelsOrgDuengerContainer DuengerContainer { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzOrgduengerAufnahme FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzOrgduengerAufnahme>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzOrgduengerAbgabe 
    {
        [Newtonsoft.Json.JsonProperty("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string DuengerCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
    
        [Newtonsoft.Json.JsonProperty("duengerContainer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzHandelsOrgDuengerContainer DuengerContainer { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzOrgduengerAbgabe FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzOrgduengerAbgabe>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzAbstractHandelsDuengerContainer 
    {
        [Newtonsoft.Json.JsonProperty("name", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Name { get; set; }
    
        [Newtonsoft.Json.JsonProperty("p2o5Gehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double P2o5Gehalt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("k2oGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double K2oGehalt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("mgoGhelalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double MgoGhelalt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double NGehalt { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzAbstractHandelsDuengerContainer FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzAbstractHandelsDuengerContainer>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzHandelsMinDuengerContainer : BilanzAbstractHandelsDuengerContainer 
    {
        [Newtonsoft.Json.JsonProperty("caoGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double CaoGehalt { get; set; }
    
        public new string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzHandelsMinDuengerContainer FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzHandelsMinDuengerContainer>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzHandelsOrgDuengerContainer : BilanzAbstractHandelsDuengerContainer 
    {
        [Newtonsoft.Json.JsonProperty("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string DuengerCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ammoniumGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double AmmoniumGehalt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("tsGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double TsGehalt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nTiere", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int NTiere { get; set; }
    
        [Newtonsoft.Json.JsonProperty("beprobungsdzatum", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Beprobungsdzatum { get; set; }
    
        public new string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzHandelsOrgDuengerContainer FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzHandelsOrgDuengerContainer>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzBerechnungWsResponse : AbstractResponse 
    {
        [Newtonsoft.Json.JsonProperty("pdfSsbData", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public byte[] PdfSsbData { get; set; }
    
        [Newtonsoft.Json.JsonProperty("bilanzMehrjaehrigResponse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzMehrjaehrigResponse BilanzMehrjaehrigResponse { get; set; }
    
        [Newtonsoft.Json.JsonProperty("grobfutterAnteilResponse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteilResponse GrobfutterAnteilResponse { get; set; }
    
        [Newtonsoft.Json.JsonProperty("zuschlaegeResponse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzZuschlaegeResponse ZuschlaegeResponse { get; set; }
    
        [Newtonsoft.Json.JsonProperty("bilanzResponseZeilen", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<BilanzResponseZeile> BilanzResponseZeilen { get; set; }
    
        [Newtonsoft.Json.JsonProperty("bilanzIbwResponse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzIbwResponse BilanzIbwResponse { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzBerechnungWsResponse FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzBerechnungWsResponse>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzGrobfutterAnteilPartResponse 
    {
        [Newtonsoft.Json.JsonProperty("aufnahme", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Aufnahme { get; set; }
    
        [Newtonsoft.Json.JsonProperty("aufnahmeMitFaktor", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int AufnahmeMitFaktor { get; set; }
    
        [Newtonsoft.Json.JsonProperty("zukauf", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Zukauf { get; set; }
    
        [Newtonsoft.Json.JsonProperty("verkauf", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Verkauf { get; set; }
    
        [Newtonsoft.Json.JsonProperty("biogasanlage", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Biogasanlage { get; set; }
    
        [Newtonsoft.Json.JsonProperty("andereVerwendung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int AndereVerwendung { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ertrag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Ertrag { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzGrobfutterAnteilPartResponse FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteilPartResponse>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzGrobfutterAnteilResponse 
    {
        [Newtonsoft.Json.JsonProperty("partN", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteilPartResponse PartN { get; set; }
    
        [Newtonsoft.Json.JsonProperty("partP", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteilPartResponse PartP { get; set; }
    
        [Newtonsoft.Json.JsonProperty("partK", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public BilanzGrobfutterAnteilPartResponse PartK { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzGrobfutterAnteilResponse FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteilResponse>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzMehrjaehrigResponse 
    {
        [Newtonsoft.Json.JsonProperty("durchschnittN", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double DurchschnittN { get; set; }
    
        [Newtonsoft.Json.JsonProperty("durchschnittP", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double DurchschnittP { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzMehrjaehrigResponse FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMehrjaehrigResponse>(data);
        }
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzZuschlaegeResponse 
    {
        [Newtonsoft.Json.JsonProperty("flaecheN", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? FlaecheN { get; set; }
    
        [Newtonsoft.Json.JsonProperty("flaecheP", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? FlaecheP { get; set; }
    
        [Newtonsoft.Json.JsonProperty("verlustN", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? VerlustN { get; set; }
    
        [Newtonsoft.Json.JsonProperty("zuschlagP", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? ZuschlagP { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
    
        public static BilanzZuschlaegeResponse FromJson(string data)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzZuschlaegeResponse>(data);
        }
    
    }
}
