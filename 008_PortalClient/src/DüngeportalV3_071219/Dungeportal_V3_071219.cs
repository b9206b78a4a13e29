namespace PortalClient.DüngeportalV3_071219
{
    using System = global::System;
    #pragma warning disable 108 // Hides inherited member.
    #pragma warning disable 162
    #pragma warning disable 219
    #pragma warning disable 1591

#pragma warning disable // Disable all warnings

/// <summary>
/// Angaben zum geernteten Grobfutter
/// </summary>
[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzPflanzenbauGrobfutter 
{
    [Newtonsoft.Json.JsonPropertyAttribute("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string KulturCode { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("nutzungCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string NutzungCode { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("flaeche", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Flaeche { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzPflanzenbauGrobfutter FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzPflanzenbauGrobfutter>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzAbstractTierischesProdukt 
{
    [Newtonsoft.Json.JsonPropertyAttribute("tierischesProduktCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string TierischesProduktCode { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzAbstractTierischesProdukt FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzAbstractTierischesProdukt>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzMilch : BilanzAbstractTierischesProdukt
{
    [Newtonsoft.Json.JsonPropertyAttribute("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Menge { get; set; }

    /// <summary>
    /// exklusive N-Bilanz relevanter Eiweissgehalt
    /// </summary>
    [Newtonsoft.Json.JsonPropertyAttribute("eiweissgehalt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double? Eiweissgehalt { get; set; }


    public new string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static new BilanzMilch FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMilch>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzTierischesProdukt : BilanzAbstractTierischesProdukt
{
    [Newtonsoft.Json.JsonPropertyAttribute("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Menge { get; set; }


    public new string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static new BilanzTierischesProdukt FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierischesProdukt>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzTierischesProduktMitSchlachtgewicht : BilanzAbstractTierischesProdukt
{
    [Newtonsoft.Json.JsonPropertyAttribute("schlachtgewicht", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Schlachtgewicht { get; set; }

    /// <summary>
    /// [%]
    /// </summary>
    [Newtonsoft.Json.JsonPropertyAttribute("ausschlachtung", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int? Ausschlachtung { get; set; }


    public new string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static new BilanzTierischesProduktMitSchlachtgewicht FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierischesProduktMitSchlachtgewicht>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzTierzukauf : BilanzAbstractTierischesProdukt
{
    [Newtonsoft.Json.JsonPropertyAttribute("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Menge { get; set; }


    public new string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static new BilanzTierzukauf FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierzukauf>(data);
    }
}

    /// <summary>
    /// Sonderkultur ohne Vollertrag
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class BilanzSonderkultur 
    {
        [Newtonsoft.Json.JsonPropertyAttribute("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("nutzungCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NutzungCode { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("gemuesekultur", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Gemuesekultur { get; set; }

        /// <summary>
        /// [ha]
        /// </summary>
        [Newtonsoft.Json.JsonPropertyAttribute("flaeche", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Flaeche { get; set; }

        /// <summary>
        /// [kg FM/dt/m3]
        /// </summary>
        [Newtonsoft.Json.JsonPropertyAttribute("ertrag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertrag { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("verwendungInBiogasanlage", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VerwendungInBiogasanlage { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("unvermeidlicherNUeberschuss", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool UnvermeidlicherNUeberschuss { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("phosphorZuschlag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool PhosphorZuschlag { get; set; }


        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static BilanzSonderkultur FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzSonderkultur>(data);
        }
    }

/// <summary>
/// Nachträgliche Zu- und Abschläge, z.B. Viehbesätze unter 0,3GV/ha
/// </summary>
[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzZuschlag 
{
    [Newtonsoft.Json.JsonPropertyAttribute("nFeld", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int NFeld { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("p2o5", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int P2o5 { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("k2o", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int K2o { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("begruendung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string Begruendung { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzZuschlag FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzZuschlag>(data);
    }
}

/// <summary>
/// Angaben aus dem Verkauf von pflanzlichen Produkten
/// </summary>
[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzVerkaufPflProdukte 
{
    [Newtonsoft.Json.JsonPropertyAttribute("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string KulturCode { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("futtermittelCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string FuttermittelCode { get; set; }

    /// <summary>
    /// [kg TM/ha]
    /// </summary>
    [Newtonsoft.Json.JsonPropertyAttribute("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Menge { get; set; }

    /// <summary>
    /// [%]
    /// </summary>
    [Newtonsoft.Json.JsonPropertyAttribute("trockensubstanz", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Trockensubstanz { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzVerkaufPflProdukte FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzVerkaufPflProdukte>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzMineralduengerAufnahme 
{
    [Newtonsoft.Json.JsonPropertyAttribute("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string DuengerCode { get; set; }

    /// <summary>
    /// [kg TM]
    /// </summary>
    [Newtonsoft.Json.JsonPropertyAttribute("mengeAufgenommen", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double MengeAufgenommen { get; set; }

    /// <summary>
    /// [kg TM]
    /// </summary>
    [Newtonsoft.Json.JsonPropertyAttribute("mengeAusgebracht", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double MengeAusgebracht { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("duengerContainer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzHandelsMinDuengerContainer DuengerContainer { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzMineralduengerAufnahme FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMineralduengerAufnahme>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzMineralduengerAbgabe 
{
    [Newtonsoft.Json.JsonPropertyAttribute("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string DuengerCode { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Menge { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("duengerContainer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzHandelsMinDuengerContainer DuengerContainer { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzMineralduengerAbgabe FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMineralduengerAbgabe>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzOrgduengerAufnahme 
{
    [Newtonsoft.Json.JsonPropertyAttribute("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string DuengerCode { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("biogas", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public bool Biogas { get; set; }

    /// <summary>
    /// [kg FM]
    /// </summary>
    [Newtonsoft.Json.JsonPropertyAttribute("mengeAufgenommen", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double MengeAufgenommen { get; set; }

    /// <summary>
    /// [kg FM]
    /// </summary>
    [Newtonsoft.Json.JsonPropertyAttribute("mengeAusgebracht", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double MengeAusgebracht { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("duengerContainer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzHandelsOrgDuengerContainer DuengerContainer { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzOrgduengerAufnahme FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzOrgduengerAufnahme>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzOrgduengerAbgabe 
{
    [Newtonsoft.Json.JsonPropertyAttribute("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string DuengerCode { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double Menge { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("duengerContainer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzHandelsOrgDuengerContainer DuengerContainer { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzOrgduengerAbgabe FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzOrgduengerAbgabe>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzAbstractHandelsDuengerContainer 
{
    [Newtonsoft.Json.JsonPropertyAttribute("name", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string Name { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("p2o5Gehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double P2o5Gehalt { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("k2oGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double K2oGehalt { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("mgoGhelalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double MgoGhelalt { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("nGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double NGehalt { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzAbstractHandelsDuengerContainer FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzAbstractHandelsDuengerContainer>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzHandelsMinDuengerContainer : BilanzAbstractHandelsDuengerContainer
{
    [Newtonsoft.Json.JsonPropertyAttribute("caoGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double CaoGehalt { get; set; }


    public new string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static new BilanzHandelsMinDuengerContainer FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzHandelsMinDuengerContainer>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzHandelsOrgDuengerContainer : BilanzAbstractHandelsDuengerContainer
{
    [Newtonsoft.Json.JsonPropertyAttribute("duengerCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string DuengerCode { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("ammoniumGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double AmmoniumGehalt { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("tsGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double TsGehalt { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("nTiere", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int NTiere { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("beprobungsdzatum", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public string Beprobungsdzatum { get; set; }


    public new string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static new BilanzHandelsOrgDuengerContainer FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzHandelsOrgDuengerContainer>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzBerechnungWsResponse : AbstractResponse
{
    [Newtonsoft.Json.JsonPropertyAttribute("pdfSsbData", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public byte[] PdfSsbData { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("bilanzMehrjaehrigResponse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzMehrjaehrigResponse BilanzMehrjaehrigResponse { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("grobfutterAnteilResponse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzGrobfutterAnteilResponse GrobfutterAnteilResponse { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("zuschlaegeResponse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzZuschlaegeResponse ZuschlaegeResponse { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("bilanzResponseZeilen", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public System.Collections.Generic.ICollection<BilanzResponseZeile> BilanzResponseZeilen { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("bilanzIbwResponse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzIbwResponse BilanzIbwResponse { get; set; }


    public new string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static new BilanzBerechnungWsResponse FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzBerechnungWsResponse>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzGrobfutterAnteilPartResponse 
{
    [Newtonsoft.Json.JsonPropertyAttribute("aufnahme", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int Aufnahme { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("aufnahmeMitFaktor", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int AufnahmeMitFaktor { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("zukauf", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int Zukauf { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("verkauf", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int Verkauf { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("biogasanlage", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int Biogasanlage { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("andereVerwendung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int AndereVerwendung { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("ertrag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int Ertrag { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzGrobfutterAnteilPartResponse FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteilPartResponse>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzGrobfutterAnteilResponse 
{
    [Newtonsoft.Json.JsonPropertyAttribute("partN", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzGrobfutterAnteilPartResponse PartN { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("partP", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzGrobfutterAnteilPartResponse PartP { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("partK", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public BilanzGrobfutterAnteilPartResponse PartK { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzGrobfutterAnteilResponse FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteilResponse>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzMehrjaehrigResponse 
{
    [Newtonsoft.Json.JsonPropertyAttribute("durchschnittN", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double DurchschnittN { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("durchschnittP", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double DurchschnittP { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzMehrjaehrigResponse FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMehrjaehrigResponse>(data);
    }
}

[System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
public class BilanzZuschlaegeResponse 
{
    [Newtonsoft.Json.JsonPropertyAttribute("flaecheN", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double? FlaecheN { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("flaecheP", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public double? FlaecheP { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("verlustN", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int? VerlustN { get; set; }

    [Newtonsoft.Json.JsonPropertyAttribute("zuschlagP", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
    public int? ZuschlagP { get; set; }


    public string ToJson() {
        return Newtonsoft.Json.JsonConvert.SerializeObject(this);
    }

    public static BilanzZuschlaegeResponse FromJson(string data) {
        return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzZuschlaegeResponse>(data);
    }
}

}

#pragma warning restore  // Enable all warnings
