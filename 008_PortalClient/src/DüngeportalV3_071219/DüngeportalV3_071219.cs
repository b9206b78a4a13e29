namespace PortalClient.DüngeportalV3_071219
{
    using System;
    using System.Collections.Generic;
    
    using System.Net.Http;
    using System.Net.Http.Headers;
    using Newtonsoft.Json;
    using Newtonsoft.Json.Converters;
    
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class DuengerContainer 
    {
        [Newtonsoft.Json.JsonProperty("code", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Code { get; set; }
        
        [Newtonsoft.Json.JsonProperty("einheit", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Einheit { get; set; }
        
        [Newtonsoft.Json.JsonProperty("naehrstoffEinheit", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string NaehrstoffEinheit { get; set; }
        
        [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Menge { get; set; }
        
        [Newtonsoft.Json.JsonProperty("eigenanalyse", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Eigenanalyse { get; set; }
        
        [Newtonsoft.Json.JsonProperty("nTags", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<Anonymous> NTags { get; set; }
        

        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static DuengerContainer FromJson(string data) 
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<DuengerContainer>(data);
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class AbstractRequest 
    {
        [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KulturCode { get; set; }


        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static AbstractRequest FromJson(string data) 
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<AbstractRequest>(data);
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class AbstractResponse 
    {
        [Newtonsoft.Json.JsonProperty("pdfData", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public byte[] PdfData { get; set; }

        [Newtonsoft.Json.JsonProperty("errorDetails", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<ErrorDetails> ErrorDetails { get; set; }


        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static AbstractResponse FromJson(string data) 
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<AbstractResponse>(data);
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class NBerechnungWsRequest : AbstractRequest
    {
        [Newtonsoft.Json.JsonProperty("vorfruchtKulturCode", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string VorfruchtKulturCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("zwischenfruchtCode", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string ZwischenfruchtCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("ertragsdurchschnitt", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertragsdurchschnitt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("rpErtragsdurchschnitt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? RpErtragsdurchschnitt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("gemarkungsnummer", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Gemarkungsnummer { get; set; }
        
        [Newtonsoft.Json.JsonProperty("beprobungsdatum", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        [JsonConverter(typeof(DateFormatConverter))]
        public System.DateTimeOffset Beprobungsdatum { get; set; }
        
        [Newtonsoft.Json.JsonProperty("schlagname", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagname { get; set; }
        
        [Newtonsoft.Json.JsonProperty("schlagnummer", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagnummer { get; set; }

        [Newtonsoft.Json.JsonProperty("schlaggroesse", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlaggroesse { get; set; }
        
        [Newtonsoft.Json.JsonProperty("strohabfuhr", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Strohabfuhr { get; set; }
        
        [Newtonsoft.Json.JsonProperty("kompostGeduengt", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool KompostGeduengt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("vorjahrDuengung", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VorjahrDuengung { get; set; }
        
        [Newtonsoft.Json.JsonProperty("vorjahrDuengungArtMineral", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VorjahrDuengungArtMineral { get; set; }
        
        [Newtonsoft.Json.JsonProperty("wasserschutzgebiet", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Wasserschutzgebiet { get; set; }
        
        [Newtonsoft.Json.JsonProperty("auswaschungsrisikoklasse", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Auswaschungsrisikoklasse { get; set; }
        
        [Newtonsoft.Json.JsonProperty("durchwurzelungstiefe", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Durchwurzelungstiefe { get; set; }
        
        [Newtonsoft.Json.JsonProperty("humusgehalt", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Humusgehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("bodenschwere", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bodenschwere { get; set; }
        
        [Newtonsoft.Json.JsonProperty("ackerzahl", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Ackerzahl { get; set; }
        
        [Newtonsoft.Json.JsonProperty("gemueseDuengeverfahren", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string GemueseDuengeverfahren { get; set; }
        
        [Newtonsoft.Json.JsonProperty("anbauGemueseInDiesemJahr", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool AnbauGemueseInDiesemJahr { get; set; }
        
        [Newtonsoft.Json.JsonProperty("gemueseVorfruchtEingearbeitet", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool GemueseVorfruchtEingearbeitet { get; set; }
        
        [Newtonsoft.Json.JsonProperty("gemueseVorfruchtAbgefahren", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool GemueseVorfruchtAbgefahren { get; set; }
        
        [Newtonsoft.Json.JsonProperty("abdeckungFolieVlies", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool AbdeckungFolieVlies { get; set; }
        
        [Newtonsoft.Json.JsonProperty("starkeWuechsigkeitOderUmbruch", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool StarkeWuechsigkeitOderUmbruch { get; set; }
        
        [Newtonsoft.Json.JsonProperty("rebenAkuterNMangel", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool RebenAkuterNMangel { get; set; }
        
        [Newtonsoft.Json.JsonProperty("spaeterNMin", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool SpaeterNMin { get; set; }
        
        [Newtonsoft.Json.JsonProperty("duengerMineralischMais", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int DuengerMineralischMais { get; set; }
        
        [Newtonsoft.Json.JsonProperty("leguminosenanteil", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Leguminosenanteil { get; set; }

        [Newtonsoft.Json.JsonProperty("gruenlandBodenart", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string GruenlandBodenart { get; set; }
        
        [Newtonsoft.Json.JsonProperty("maisDuenger", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public DuengerContainer MaisDuenger { get; set; }
        
        [Newtonsoft.Json.JsonProperty("duenger", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<DuengerContainer> Duenger { get; set; }

        [Newtonsoft.Json.JsonProperty("n0030", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N0030 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("n3060", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N3060 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("n6090", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N6090 { get; set; }
        
        [Newtonsoft.Json.JsonProperty("referenzwert", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Referenzwert { get; set; }


        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static NBerechnungWsRequest FromJson(string data) 
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<NBerechnungWsRequest>(data);
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class NBerechnungWsResponse : AbstractResponse
    {
        [Newtonsoft.Json.JsonProperty("nObergrenze", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? NObergrenze { get; set; }

        [Newtonsoft.Json.JsonProperty("nEmpfehlung", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? NEmpfehlung { get; set; }

        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static NBerechnungWsResponse FromJson(string data) 
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<NBerechnungWsResponse>(data);
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class GnsBerechnungWsRequest : AbstractRequest
    {
        [Newtonsoft.Json.JsonProperty("vorfruchtKulturCode", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string VorfruchtKulturCode { get; set; }
        
        [Newtonsoft.Json.JsonProperty("vorfruchtErtrag", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double VorfruchtErtrag { get; set; } 
        
        [Newtonsoft.Json.JsonProperty("ertragsdurchschnitt", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertragsdurchschnitt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("gemarkungsnummer", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Gemarkungsnummer { get; set; }
        
        [Newtonsoft.Json.JsonProperty("beprobungsdatum", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        [JsonConverter(typeof(DateFormatConverter))]
        public System.DateTimeOffset Beprobungsdatum { get; set; }
        
        [Newtonsoft.Json.JsonProperty("schlagname", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagname { get; set; }
        
        [Newtonsoft.Json.JsonProperty("schlagnummer", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagnummer { get; set; }
        
        [Newtonsoft.Json.JsonProperty("schlaggroesse", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlaggroesse { get; set; }

        [Newtonsoft.Json.JsonProperty("pGehalt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? PGehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("pGehaltsklasse", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string PGehaltsklasse { get; set; }
        
        [Newtonsoft.Json.JsonProperty("kGehalt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? KGehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("kGehaltsklasse", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string KGehaltsklasse { get; set; }
        
        [Newtonsoft.Json.JsonProperty("mgGehalt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? MgGehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("mgGehaltsklasse", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string MgGehaltsklasse { get; set; }

        [Newtonsoft.Json.JsonProperty("resteAbgefahren", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool ResteAbgefahren { get; set; }
        
        [Newtonsoft.Json.JsonProperty("humusgehalt", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Humusgehalt { get; set; }
        
        [Newtonsoft.Json.JsonProperty("phWert", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double PhWert { get; set; }
        
        [Newtonsoft.Json.JsonProperty("bodenart", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bodenart { get; set; }
        
        [Newtonsoft.Json.JsonProperty("duenger", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public DuengerContainer Duenger { get; set; }
        
        [Newtonsoft.Json.JsonProperty("erdbeerResteAbgefahren", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool ErdbeerResteAbgefahren { get; set; }
        
        [Newtonsoft.Json.JsonProperty("eigenanalyseWertP", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertP { get; set; }
        
        [Newtonsoft.Json.JsonProperty("eigenanalyseWertK", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertK { get; set; }
        
        [Newtonsoft.Json.JsonProperty("eigenanalyseWertMg", Required = Newtonsoft.Json.Required.Always, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertMg { get; set; }
        

        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static GnsBerechnungWsRequest FromJson(string data) 
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<GnsBerechnungWsRequest>(data);
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public partial class GnsBerechnungWsResponse : AbstractResponse
    {
        [Newtonsoft.Json.JsonProperty("duengebedarfP", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfP { get; set; }
        
        [Newtonsoft.Json.JsonProperty("abfuhrP", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrP { get; set; }
        
        [Newtonsoft.Json.JsonProperty("duengebedarfK", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfK { get; set; }
        
        [Newtonsoft.Json.JsonProperty("abfuhrK", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrK { get; set; }
        
        [Newtonsoft.Json.JsonProperty("duengebedarfMg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfMg { get; set; }
        
        [Newtonsoft.Json.JsonProperty("abfuhrMg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? AbfuhrMg { get; set; }
        
        [Newtonsoft.Json.JsonProperty("duengebedarfPOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfPOrg { get; set; }
        
        [Newtonsoft.Json.JsonProperty("duengebedarfKOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfKOrg { get; set; }
        
        [Newtonsoft.Json.JsonProperty("duengebedarfMgOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfMgOrg { get; set; }
        
        [Newtonsoft.Json.JsonProperty("kalkbedarf", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Kalkbedarf { get; set; }
        
        [Newtonsoft.Json.JsonProperty("kalkMax", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? KalkMax { get; set; }

        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }
        
        public static GnsBerechnungWsResponse FromJson(string data) 
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<GnsBerechnungWsResponse>(data);
        }
    }
}
