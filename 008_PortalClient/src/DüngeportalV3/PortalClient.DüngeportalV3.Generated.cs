namespace PortalClient.DüngeportalV3 {
    using System = global::System;


    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class AbstractResponse 
    {
        [Newtonsoft.Json.JsonPropertyAttribute("pdfData", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public byte[] PdfData { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("errorDetails", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<ErrorDetails> ErrorDetails { get; set; }


        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static AbstractResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<AbstractResponse>(data);
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class NBerechnungWsRequest : AbstractRequest 
    {
        [Newtonsoft.Json.JsonPropertyAttribute("vorfruchtKulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string VorfruchtKulturCode { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("zwischenfruchtCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string ZwischenfruchtCode { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("ertragsdurchschnitt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertragsdurchschnitt { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("rpErtragsdurchschnitt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? RpErtragsdurchschnitt { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("gemarkungsnummer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Gemarkungsnummer { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("beprobungsdatum", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        [Newtonsoft.Json.JsonConverter(typeof(DateFormatConverter))]
        public System.DateTimeOffset Beprobungsdatum { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("schlagname", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagname { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("schlagnummer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagnummer { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("schlaggroesse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlaggroesse { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("nitratgebiet", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Nitratgebiet { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("strohabfuhr", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Strohabfuhr { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("kompostGeduengt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool KompostGeduengt { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("vorjahrDuengung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VorjahrDuengung { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("vorjahrDuengungArtMineral", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VorjahrDuengungArtMineral { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("wasserschutzgebiet", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Wasserschutzgebiet { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("auswaschungsrisikoklasse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Auswaschungsrisikoklasse { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("durchwurzelungstiefe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Durchwurzelungstiefe { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("humusgehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Humusgehalt { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("bodenschwere", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bodenschwere { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("ackerzahl", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Ackerzahl { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("gemueseDuengeverfahren", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string GemueseDuengeverfahren { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("anbauGemueseInDiesemJahr", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool AnbauGemueseInDiesemJahr { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("gemueseVorfruchtEingearbeitet", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool GemueseVorfruchtEingearbeitet { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("gemueseVorfruchtAbgefahren", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool GemueseVorfruchtAbgefahren { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("abdeckungFolieVlies", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool AbdeckungFolieVlies { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("starkeWuechsigkeitOderUmbruch", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool StarkeWuechsigkeitOderUmbruch { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("rebenAkuterNMangel", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool RebenAkuterNMangel { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("spaeterNMin", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool SpaeterNMin { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("duengerMineralischMais", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int DuengerMineralischMais { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("leguminosenanteil", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Leguminosenanteil { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("gruenlandBodenart", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string GruenlandBodenart { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("maisDuenger", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public DuengerContainer MaisDuenger { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("duenger", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<DuengerContainer> Duenger { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("n0030", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N0030 { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("n3060", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N3060 { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("n6090", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N6090 { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("referenzwert", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Referenzwert { get; set; }

        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static NBerechnungWsRequest FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<NBerechnungWsRequest>(data);
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class NBerechnungWsResponse : AbstractResponse 
    {
        [Newtonsoft.Json.JsonPropertyAttribute("nObergrenze", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? NObergrenze { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("nEmpfehlung", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? NEmpfehlung { get; set; }


        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static NBerechnungWsResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<NBerechnungWsResponse>(data);
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class GnsBerechnungWsRequest : AbstractRequest 
    {
        [Newtonsoft.Json.JsonPropertyAttribute("vorfruchtKulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string VorfruchtKulturCode { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("vorfruchtErtrag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double VorfruchtErtrag { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("ertragsdurchschnitt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertragsdurchschnitt { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("gemarkungsnummer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Gemarkungsnummer { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("beprobungsdatum", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        [Newtonsoft.Json.JsonConverter(typeof(DateFormatConverter))]
        public System.DateTimeOffset Beprobungsdatum { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("schlagname", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagname { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("schlagnummer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagnummer { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("schlaggroesse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlaggroesse { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("pGehalt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? PGehalt { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("pGehaltsklasse", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string PGehaltsklasse { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("kGehalt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? KGehalt { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("kGehaltsklasse", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KGehaltsklasse { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("mgGehalt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? MgGehalt { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("mgGehaltsklasse", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string MgGehaltsklasse { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("resteAbgefahren", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool ResteAbgefahren { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("humusgehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Humusgehalt { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("phWert", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double PhWert { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("bodenart", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bodenart { get; set; }
        [Newtonsoft.Json.JsonPropertyAttribute("duenger", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public DuengerContainer Duenger { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("erdbeerResteAbgefahren", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool ErdbeerResteAbgefahren { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("eigenanalyseWertP", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertP { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("eigenanalyseWertK", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertK { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("eigenanalyseWertMg", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertMg { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("nitratgebiet", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Nitratgebiet { get; set; }

        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static GnsBerechnungWsRequest FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<GnsBerechnungWsRequest>(data);
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class GnsBerechnungWsResponse : AbstractResponse 
    {
        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfP", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfP { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("abfuhrP", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrP { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfK", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfK { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("abfuhrK", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrK { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfMg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfMg { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("abfuhrMg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrMg { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfPOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfPOrg { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfKOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfKOrg { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("duengebedarfMgOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfMgOrg { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("kalkbedarf", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Kalkbedarf { get; set; }

        [Newtonsoft.Json.JsonPropertyAttribute("kalkMax", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? KalkMax { get; set; }


        public string ToJson() {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        public static GnsBerechnungWsResponse FromJson(string data) {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<GnsBerechnungWsResponse>(data);
        }
    }
}
