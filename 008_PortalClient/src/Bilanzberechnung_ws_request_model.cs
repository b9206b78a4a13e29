namespace PortalClient {
    namespace DüngeportalV3_071219 {
        using System = global::System;

        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzConfig
        {
            [Newtonsoft.Json.JsonProperty("stoffstrombilanz", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public bool Stoffstrombilanz { get; set; }
        
            [Newtonsoft.Json.JsonProperty("naehrstoffvergleich", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public bool Naehrstoffvergleich { get; set; }
        
            [Newtonsoft.Json.JsonProperty("bilanzname", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string Bilanzname { get; set; }
        
            [Newtonsoft.Json.JsonProperty("kalenderjahr", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public bool Kalenderjahr { get; set; }
        
            [Newtonsoft.Json.JsonProperty("bilanzjahr", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Bilanzjahr { get; set; }
        
            [Newtonsoft.Json.JsonProperty("stickstoffDeposition", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int StickstoffDeposition { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzConfig FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzConfig>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzBiogasanlage
        {
            [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string KulturCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("futtermittelCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string FuttermittelCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double Menge { get; set; }
        
            [Newtonsoft.Json.JsonProperty("trockensubstanz", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double Trockensubstanz { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzBiogasanlage FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzBiogasanlage>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class FuttermittelContainer
        {
            [Newtonsoft.Json.JsonProperty("bezeichnung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string Bezeichnung { get; set; }
        
            [Newtonsoft.Json.JsonProperty("trockensubstanz", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double? Trockensubstanz { get; set; }
        
            [Newtonsoft.Json.JsonProperty("gaerresteFaktor", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double GaerresteFaktor { get; set; }
        
            [Newtonsoft.Json.JsonProperty("p2o5Gehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double P2o5Gehalt { get; set; }
        
            [Newtonsoft.Json.JsonProperty("k2oGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double K2oGehalt { get; set; }
        
            [Newtonsoft.Json.JsonProperty("mgoGhelalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double MgoGhelalt { get; set; }
        
            [Newtonsoft.Json.JsonProperty("nGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double NGehalt { get; set; }
        
            [Newtonsoft.Json.JsonProperty("caoGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double CaoGehalt { get; set; }
        
            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static FuttermittelContainer FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<FuttermittelContainer>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzFuttermittel
        {
            [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string KulturCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("futtermittelCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string FuttermittelCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double Menge { get; set; }
        
            [Newtonsoft.Json.JsonProperty("trockensubstanz", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double? Trockensubstanz { get; set; }
        
            [Newtonsoft.Json.JsonProperty("futtermittel", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public FuttermittelContainer Futtermittel { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzFuttermittel FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzFuttermittel>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzFuttermittelZukauf : BilanzFuttermittel
        {
            public new string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public new static BilanzFuttermittelZukauf FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzFuttermittelZukauf>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzFuttermittelVerkauf : BilanzFuttermittel
        {
            [Newtonsoft.Json.JsonProperty("grobfutter", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public bool Grobfutter { get; set; }

            public new string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public new static BilanzFuttermittelVerkauf FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzFuttermittelVerkauf>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzSaatgut
        {
            [Newtonsoft.Json.JsonProperty("saatgutCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string SaatgutCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double Menge { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzSaatgut FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzSaatgut>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzGrobfutterAnteil
        {
            [Newtonsoft.Json.JsonProperty("ackerfutter", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double Ackerfutter { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzGrobfutterAnteil FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterAnteil>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzGrobfutterEingabe
        {
            [Newtonsoft.Json.JsonProperty("futtermittelCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string FuttermittelCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("nutzungGrobfutterCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string NutzungGrobfutterCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("menge", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double Menge { get; set; }
        
            [Newtonsoft.Json.JsonProperty("futtermittel", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public FuttermittelContainer Futtermittel { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzGrobfutterEingabe FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzGrobfutterEingabe>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzMehrjaehrig
        {
            [Newtonsoft.Json.JsonProperty("nx-1", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Nx1 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("nx-2", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Nx2 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("px-1", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Px1 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("px-2", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Px2 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("px-3", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Px3 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("px-4", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Px4 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("px-5", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Px5 { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzMehrjaehrig FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzMehrjaehrig>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzTierbestand
        {
            [Newtonsoft.Json.JsonProperty("tierartCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string TierartCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("mittlererJahresbestand", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double MittlererJahresbestand { get; set; }
        
            [Newtonsoft.Json.JsonProperty("haltungsverfahrenCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string HaltungsverfahrenCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("verwendungInBioagsanlage", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public bool VerwendungInBioagsanlage { get; set; }
        
            [Newtonsoft.Json.JsonProperty("weidetage", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Weidetage { get; set; }
        
            [Newtonsoft.Json.JsonProperty("weidestunden", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public int Weidestunden { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzTierbestand FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzTierbestand>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzNLieferung
        {
            [Newtonsoft.Json.JsonProperty("flaecheLegumLt5", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double FlaecheLegumLt5 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("flaecheLegum5To10", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double FlaecheLegum5To10 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("flaecheLegum10To20", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double FlaecheLegum10To20 { get; set; }
        
            [Newtonsoft.Json.JsonProperty("flaecheLegumGt20", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double FlaecheLegumGt20 { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzNLieferung FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzNLieferung>(data);
            }
        }
    
        [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
        public class BilanzPflanzenbau
        {
            [Newtonsoft.Json.JsonProperty("kulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string KulturCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("nutzungCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public string NutzungCode { get; set; }
        
            [Newtonsoft.Json.JsonProperty("flaeche", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double Flaeche { get; set; }
        
            [Newtonsoft.Json.JsonProperty("ertrag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double Ertrag { get; set; }
        
            [Newtonsoft.Json.JsonProperty("tsGehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public double TsGehalt { get; set; }
        
            [Newtonsoft.Json.JsonProperty("biogas", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
            public bool Biogas { get; set; }

            public string ToJson() {
                return Newtonsoft.Json.JsonConvert.SerializeObject(this);
            }
    
            public static BilanzPflanzenbau FromJson(string data) {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<BilanzPflanzenbau>(data);
            }
        }
    }
}
