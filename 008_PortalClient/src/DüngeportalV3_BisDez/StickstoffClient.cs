/*
 * Defines request and response shapes for two calculations, one pair named N and one named Gns, as
 * plain properties that Newtonsoft maps to JSON keys through explicit attributes. A request is
 * filled and turned into text with ToJson, and reply text is parsed with the matching response
 * type's FromJson. The responses inherit PdfData and ErrorDetails from AbstractResponse, so
 * results and errors arrive in one object. The types share no state, and no call order is needed
 * beyond pairing each request with its own response type.
 */
namespace PortalClient.DüngeportalV3_BisDez
{
    using System;
    using System.Collections.Generic;

    using global::System.Globalization;
    using global::System.Net.Http;
    using global::System.Net.Http.Headers;
    using global::System.Text;
    using global::System.Text.RegularExpressions;
    using global::Newtonsoft.Json;
    using global::Newtonsoft.Json.Converters;

    /// <summary>
    /// Every non-nullable property here is written on each serialization, because
    /// NullValueHandling.Ignore drops only nulls. An unset double, int or bool therefore goes out
    /// as 0 or false and looks the same as a deliberate zero.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class NBerechnungWsRequest : AbstractRequest
    {
        /// <summary>
        /// Strings marked DisallowNull are left out of the output while null. A JSON null for them
        /// makes FromJson throw JsonSerializationException, and an absent key leaves them null.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("vorfruchtKulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string VorfruchtKulturCode { get; set; }
    
        [Newtonsoft.Json.JsonProperty("zwischenfruchtCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string ZwischenfruchtCode { get; set; }
    
        /// <summary>
        /// Compare RpErtragsdurchschnitt below: this value is always sent, as 0 if it was never
        /// set, while the nullable one is omitted until it is given a value.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("ertragsdurchschnitt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertragsdurchschnitt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("rpErtragsdurchschnitt", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? RpErtragsdurchschnitt { get; set; }
    
        /// <summary>
        /// Example: a request built without setting this property serializes as
        /// "gemarkungsnummer":0.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("gemarkungsnummer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Gemarkungsnummer { get; set; }
    
        /// <summary>
        /// The named converter controls the text form of the date. As a struct the value is never
        /// null, so the key is always present and holds the default DateTimeOffset when unset.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("beprobungsdatum", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        [Newtonsoft.Json.JsonConverter(typeof(PortalClient.DüngeportalV3_BisDez.DateFormatConverter))]
        public System.DateTimeOffset Beprobungsdatum { get; set; }
    
        [Newtonsoft.Json.JsonProperty("schlagname", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagname { get; set; }
    
        [Newtonsoft.Json.JsonProperty("schlagnummer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagnummer { get; set; }
    
        [Newtonsoft.Json.JsonProperty("schlaggroesse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlaggroesse { get; set; }
    
        /// <summary>
        /// From here on the bool flags are always written as true or false. On read a missing key
        /// leaves false, so an absent flag and a false flag cannot be told apart.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("strohabfuhr", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool Strohabfuhr { get; set; }
    
        [Newtonsoft.Json.JsonProperty("kompostGeduengt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool KompostGeduengt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("vorjahrDuengung", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VorjahrDuengung { get; set; }
    
        [Newtonsoft.Json.JsonProperty("vorjahrDuengungArtMineral", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool VorjahrDuengungArtMineral { get; set; }
    
        /// <summary>
        /// Plain strings with no format check in this class; any text passes through unchanged.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("wasserschutzgebiet", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Wasserschutzgebiet { get; set; }
    
        [Newtonsoft.Json.JsonProperty("auswaschungsrisikoklasse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Auswaschungsrisikoklasse { get; set; }
    
        [Newtonsoft.Json.JsonProperty("durchwurzelungstiefe", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Durchwurzelungstiefe { get; set; }
    
        [Newtonsoft.Json.JsonProperty("humusgehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Humusgehalt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("bodenschwere", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bodenschwere { get; set; }
    
        /// <summary>
        /// Held as a string, not a number, so it is sent in quotes and never checked for being
        /// numeric here.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("ackerzahl", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Ackerzahl { get; set; }
    
        [Newtonsoft.Json.JsonProperty("gemueseDuengeverfahren", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string GemueseDuengeverfahren { get; set; }
    
        [Newtonsoft.Json.JsonProperty("anbauGemueseInDiesemJahr", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool AnbauGemueseInDiesemJahr { get; set; }
    
        [Newtonsoft.Json.JsonProperty("gemueseVorfruchtEingearbeitet", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool GemueseVorfruchtEingearbeitet { get; set; }
    
        [Newtonsoft.Json.JsonProperty("gemueseVorfruchtAbgefahren", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool GemueseVorfruchtAbgefahren { get; set; }
    
        [Newtonsoft.Json.JsonProperty("abdeckungFolieVlies", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool AbdeckungFolieVlies { get; set; }
    
        [Newtonsoft.Json.JsonProperty("starkeWuechsigkeitOderUmbruch", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool StarkeWuechsigkeitOderUmbruch { get; set; }
    
        [Newtonsoft.Json.JsonProperty("rebenAkuterNMangel", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool RebenAkuterNMangel { get; set; }
    
        [Newtonsoft.Json.JsonProperty("spaeterNMin", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool SpaeterNMin { get; set; }
    
        /// <summary>
        /// An int, so a fractional amount cannot be carried; when unset it is sent as 0.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("duengerMineralischMais", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int DuengerMineralischMais { get; set; }
    
        [Newtonsoft.Json.JsonProperty("leguminosenanteil", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Leguminosenanteil { get; set; }
    
        [Newtonsoft.Json.JsonProperty("gruenlandBodenart", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string GruenlandBodenart { get; set; }
    
        /// <summary>
        /// A single container under its own key, separate from the duenger collection below; a null
        /// value leaves the key out.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("maisDuenger", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public DuengerContainer MaisDuenger { get; set; }
    
        /// <summary>
        /// Declared as ICollection, so on read Newtonsoft fills it with a List. A null collection
        /// omits the key, and an empty one is written as [].
        /// </summary>
        [Newtonsoft.Json.JsonProperty("duenger", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<DuengerContainer> Duenger { get; set; }
    
        /// <summary>
        /// The four nullable doubles from here on are optional in both directions. Null leaves the
        /// key out, and an absent key or a JSON null reads back as null.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("n0030", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N0030 { get; set; }
    
        [Newtonsoft.Json.JsonProperty("n3060", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N3060 { get; set; }
    
        [Newtonsoft.Json.JsonProperty("n6090", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? N6090 { get; set; }
    
        [Newtonsoft.Json.JsonProperty("referenzwert", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double? Referenzwert { get; set; }
    
        /// <summary>
        /// Passes this without a declared type, so the serializer uses the instance's runtime type
        /// and that type's attributes.
        /// </summary>
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        /// <exception cref="Newtonsoft.Json.JsonSerializationException"></exception>
        public static NBerechnungWsRequest FromJson(string data) 
        {
            // Under default settings, keys with no matching property are skipped. A JSON null for
            // any DisallowNull property raises JsonSerializationException.
            return Newtonsoft.Json.JsonConvert.DeserializeObject<NBerechnungWsRequest>(data);
        }
    }

    /// <summary>
    /// Adds the two N results to the inherited PdfData and ErrorDetails. Both results are nullable
    /// ints, so a reply without them, for example one carrying only errorDetails, leaves them null
    /// rather than 0.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class NBerechnungWsResponse : AbstractResponse
    {
        [Newtonsoft.Json.JsonProperty("nObergrenze", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? NObergrenze { get; set; }
    
        [Newtonsoft.Json.JsonProperty("nEmpfehlung", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? NEmpfehlung { get; set; }
    
        /// <summary>
        /// Declared without new or override, this method hides AbstractResponse.ToJson, so a call
        /// through a base-typed reference binds to the base method. That base method gives the same
        /// text, because it also serializes this by its runtime type.
        /// </summary>
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        /// <exception cref="Newtonsoft.Json.JsonSerializationException"></exception>
        public static NBerechnungWsResponse FromJson(string data) 
        {
            // Hides the static AbstractResponse.FromJson of the same name. Parsing this reply
            // through the base method would drop nObergrenze and nEmpfehlung, since that method
            // builds only an AbstractResponse.
            return Newtonsoft.Json.JsonConvert.DeserializeObject<NBerechnungWsResponse>(data);
        }
    }

    /// <summary>
    /// Several keys match those of NBerechnungWsRequest but are declared again here rather than
    /// inherited. A change to one class's mapping therefore does not carry over to the other.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class GnsBerechnungWsRequest : AbstractRequest
    {
        [Newtonsoft.Json.JsonProperty("vorfruchtKulturCode", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string VorfruchtKulturCode { get; set; }
    
        /// <summary>
        /// Always sent, as 0 when unset.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("vorfruchtErtrag", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double VorfruchtErtrag { get; set; }
    
        [Newtonsoft.Json.JsonProperty("ertragsdurchschnitt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Ertragsdurchschnitt { get; set; }
    
        [Newtonsoft.Json.JsonProperty("gemarkungsnummer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int Gemarkungsnummer { get; set; }
    
        [Newtonsoft.Json.JsonProperty("beprobungsdatum", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        [Newtonsoft.Json.JsonConverter(typeof(PortalClient.DüngeportalV3_BisDez.DateFormatConverter))]
        public System.DateTimeOffset Beprobungsdatum { get; set; }
    
        [Newtonsoft.Json.JsonProperty("schlagname", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagname { get; set; }
    
        [Newtonsoft.Json.JsonProperty("schlagnummer", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Schlagnummer { get; set; }
    
        [Newtonsoft.Json.JsonProperty("schlaggroesse", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Schlaggroesse { get; set; }
    
        /// <summary>
        /// Each nutrient comes as an optional pair, a nullable value and a class string, both with
        /// Required.Default. Either may be absent or null on read, and a null one is left out on
        /// write.
        /// </summary>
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
    
        /// <summary>
        /// ResteAbgefahren and ErdbeerResteAbgefahren are separate flags written independently;
        /// both default to false.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("resteAbgefahren", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool ResteAbgefahren { get; set; }
    
        [Newtonsoft.Json.JsonProperty("humusgehalt", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double Humusgehalt { get; set; }
    
        /// <summary>
        /// When unset this is sent as 0, which the class cannot tell apart from a measured 0.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("phWert", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double PhWert { get; set; }
    
        [Newtonsoft.Json.JsonProperty("bodenart", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string Bodenart { get; set; }
    
        /// <summary>
        /// In NBerechnungWsRequest the duenger key holds a collection, but here the same key holds
        /// a single container. JSON written for one request type therefore does not fit the other.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("duenger", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public DuengerContainer Duenger { get; set; }
    
        [Newtonsoft.Json.JsonProperty("erdbeerResteAbgefahren", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public bool ErdbeerResteAbgefahren { get; set; }
    
        /// <summary>Phosphat</summary>
        [Newtonsoft.Json.JsonProperty("eigenanalyseWertP", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertP { get; set; }
    
        /// <summary>Kalium</summary>
        [Newtonsoft.Json.JsonProperty("eigenanalyseWertK", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertK { get; set; }
    
        /// <summary>Magnesium</summary>
        [Newtonsoft.Json.JsonProperty("eigenanalyseWertMg", Required = Newtonsoft.Json.Required.DisallowNull, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public double EigenanalyseWertMg { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        /// <exception cref="Newtonsoft.Json.JsonSerializationException"></exception>
        public static GnsBerechnungWsRequest FromJson(string data) 
        {
            // A JSON null for eigenanalyseWertP, K or Mg, or for any other DisallowNull key,
            // throws JsonSerializationException, while an absent key yields 0.
            return Newtonsoft.Json.JsonConvert.DeserializeObject<GnsBerechnungWsRequest>(data);
        }
    }

    /// <summary>
    /// Duengebedarf values are whole numbers and Abfuhr values are doubles, so only the Abfuhr
    /// values keep fractions. Every result is nullable and stays null when the reply omits it.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class GnsBerechnungWsResponse : AbstractResponse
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
    
        /// <summary>
        /// The Org variants are separate keys with their own nullable values; nothing in this class
        /// derives them from the plain Duengebedarf values.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("duengebedarfPOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfPOrg { get; set; }
    
        [Newtonsoft.Json.JsonProperty("duengebedarfKOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfKOrg { get; set; }
    
        [Newtonsoft.Json.JsonProperty("duengebedarfMgOrg", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? DuengebedarfMgOrg { get; set; }
    
        /// <summary>
        /// Kalkbedarf and KalkMax are independent nullable ints, and no check here relates one to
        /// the other.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("kalkbedarf", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? Kalkbedarf { get; set; }
    
        [Newtonsoft.Json.JsonProperty("kalkMax", Required = Newtonsoft.Json.Required.Default, NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public int? KalkMax { get; set; }
    
        /// <summary>
        /// Hides the base ToJson in the same way as the N response; the output is the same
        /// whichever method is bound.
        /// </summary>
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        /// <exception cref="Newtonsoft.Json.JsonSerializationException"></exception>
        public static GnsBerechnungWsResponse FromJson(string data) 
        {
            // Parse replies through this method, not the base one, or the P, K, Mg and Kalk
            // results are lost.
            return Newtonsoft.Json.JsonConvert.DeserializeObject<GnsBerechnungWsResponse>(data);
        }
    }
}
