namespace PortalClient.DüngeportalV3
{
    using System = global::System;

    /// <summary>
    /// Client of the state fertiliser portal's JSON web service. Each calculation posts its request
    /// as JSON to a path below BaseUrl; 200 returns the typed response, 400 (the portal's
    /// validation answer, a response body with ErrorDetails) throws SwaggerException&lt;T&gt;, any
    /// other status throws SwaggerException with the body text.
    /// </summary>
    public class Client
    {
        private static readonly System.Net.Http.HttpClient _httpClient = new System.Net.Http.HttpClient();

        /// <summary>
        /// The caller passes the production or test address. The application setting
        /// "DuengeportalUrl" (or the environment variable DUENGEPORTAL_URL) replaces it, so a run
        /// can be pointed at a portal on this machine.
        /// </summary>
        public Client(string baseUrl)
        {
            BaseUrl = System.Configuration.ConfigurationManager.AppSettings["DuengeportalUrl"]
                ?? System.Environment.GetEnvironmentVariable("DUENGEPORTAL_URL")
                ?? baseUrl;
        }

        public string BaseUrl { get; set; }

        /// <summary>N requirement of a field (N upper limit and recommendation, report PDF).</summary>
        public System.Threading.Tasks.Task<NBerechnungWsResponse> ComputeNAsync(NBerechnungWsRequest request)
        {
            return SendAsync<NBerechnungWsResponse>("n-berechnung", request);
        }

        /// <summary>P, K, Mg and lime requirement of a field (report PDF).</summary>
        public System.Threading.Tasks.Task<GnsBerechnungWsResponse> ComputeGnsAsync(GnsBerechnungWsRequest request)
        {
            return SendAsync<GnsBerechnungWsResponse>("gns-berechnung", request);
        }

        /// <summary>Nutrient balance and material-flow balance of the farm (report PDFs).</summary>
        public System.Threading.Tasks.Task<BilanzBerechnungWsResponse> ComputeBilanzAsync(BilanzBerechnungWsRequest request)
        {
            return SendAsync<BilanzBerechnungWsResponse>("bilanz-berechnung", request);
        }

        /// <summary>The portal's reference list of one type (crop codes, districts, fertilisers …).</summary>
        public System.Threading.Tasks.Task<System.Collections.Generic.ICollection<Referenzdatum>> GetReferenzdatenAsync(ReferenzdatenType typ)
        {
            return SendAsync<System.Collections.Generic.ICollection<Referenzdatum>>("referenzdaten/" + typ, null);
        }

        private async System.Threading.Tasks.Task<T> SendAsync<T>(string pfad, object request)
        {
            var method = request == null ? System.Net.Http.HttpMethod.Get : System.Net.Http.HttpMethod.Post;
            using (var message = new System.Net.Http.HttpRequestMessage(method, BaseUrl.TrimEnd('/') + "/" + pfad))
            {
                if (request != null)
                    message.Content = new System.Net.Http.StringContent(Newtonsoft.Json.JsonConvert.SerializeObject(request), System.Text.Encoding.UTF8, "application/json");
                message.Headers.Accept.Add(new System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"));

                using (var response = await _httpClient.SendAsync(message).ConfigureAwait(false))
                {
                    var status = (int)response.StatusCode;
                    var text = response.Content == null ? null : await response.Content.ReadAsStringAsync().ConfigureAwait(false);
                    if (status == 200)
                        return Lesen<T>(status, text);
                    if (status == 400)
                        throw new SwaggerException<T>("Das Portal hat die Anfrage abgewiesen.", status, text, Lesen<T>(status, text), null);
                    throw new SwaggerException("Unerwarteter HTTP-Status des Portals (" + status + ").", status, text, null);
                }
            }
        }

        private static T Lesen<T>(int status, string text)
        {
            try
            {
                return Newtonsoft.Json.JsonConvert.DeserializeObject<T>(text);
            }
            catch (Newtonsoft.Json.JsonException ex)
            {
                throw new SwaggerException("Die Antwort des Portals ist nicht lesbar.", status, text, ex);
            }
        }
    }

    /// <summary>
    /// A portal answer with an unexpected status. Message ends with the status and the body
    /// text, from which callers read the portal's "message" and "additionalMessage".
    /// </summary>
    public class SwaggerException : System.Exception
    {
        public SwaggerException(string message, int statusCode, string response, System.Exception innerException)
            : base(message + "\n\nStatus: " + statusCode + "\nResponse:\n" + response, innerException)
        {
            StatusCode = statusCode;
            Response = response;
        }

        public int StatusCode { get; private set; }

        public string Response { get; private set; }
    }

    /// <summary>A rejected request whose body is the typed response with its ErrorDetails.</summary>
    public class SwaggerException<TResult> : SwaggerException
    {
        public SwaggerException(string message, int statusCode, string response, TResult result, System.Exception innerException)
            : base(message, statusCode, response, innerException)
        {
            Result = result;
        }

        public TResult Result { get; private set; }
    }
}
