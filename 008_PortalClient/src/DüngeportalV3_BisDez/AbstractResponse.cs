/*
 * Holds the fields every response shares: an optional PDF payload and a list of error details. It
 * also has helpers that turn an instance into JSON text and parse JSON text back into this base
 * type.
 */
namespace PortalClient.DüngeportalV3_BisDez
{
    using System.Collections.Generic;

    using global::System.Globalization;
    using global::System.Text.RegularExpressions;
    using global::Newtonsoft.Json;
    using global::Newtonsoft.Json.Converters;

    [global::System.CodeDom.Compiler.GeneratedCode("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public class AbstractResponse
    {
        /// <summary>
        /// Newtonsoft writes a byte array as a single base64 string and reads it back the same way;
        /// a null array is left out on write.
        /// </summary>
        [global::Newtonsoft.Json.JsonProperty("pdfData", Required = global::Newtonsoft.Json.Required.Default, NullValueHandling = global::Newtonsoft.Json.NullValueHandling.Ignore)]
        public byte[] PdfData { get; set; }
    
        /// <summary>
        /// An explicit JSON null for this key makes parsing throw, while an absent key simply
        /// leaves the property null.
        /// </summary>
        [global::Newtonsoft.Json.JsonProperty("errorDetails", Required = global::Newtonsoft.Json.Required.DisallowNull , NullValueHandling = global::Newtonsoft.Json.NullValueHandling.Ignore)]
        public System.Collections.Generic.ICollection<ErrorDetails> ErrorDetails { get; set; }
    
        public string ToJson() 
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(this);
        }

        /// <exception cref="Newtonsoft.Json.JsonSerializationException"></exception>
        public static AbstractResponse FromJson(string data) 
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<AbstractResponse>(data);
        }
    }
}
