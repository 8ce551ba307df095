/*
 * Reads an account's licence and usage from the JSON service. Each method first builds a GET
 * request into the inherited request field through CreateGetRequest. ReadResponse then sends that
 * request, and Json.NET maps the body onto License or DataUsage. The request has to be created
 * before ReadResponse runs. An HTTP error status surfaces as a WebException from GetResponse.
 */
namespace ZenvaNix.DataService
{
    using JALRAREN.Data.Entities.ZipData;
    using Newtonsoft.Json;

    public class Account : ServiceBase
    {
        public Account()
            : base()
        {
        }

        public License ReadLicense(string username, string password, string version)
        {
            // The version is escaped so that slashes or spaces in it stay inside one path segment;
            // a null version gives an empty segment, ending in "readlicense//".
            this.CreateGetRequest("/account.svc/json/readlicense/" + System.Uri.EscapeDataString(version ?? string.Empty) + "/", ContentType.Json, username, password);
            return JsonConvert.DeserializeObject<License>(this.ReadResponse());
        }

        public DataUsage ReadUsage(string username, string password, bool includeRequests)
        {
            this.CreateGetRequest("/account.svc/json/readusage/" + (includeRequests ? "true" : "false") + "/", ContentType.Json, username, password);
            return JsonConvert.DeserializeObject<DataUsage>(this.ReadResponse());
        }

        private string ReadResponse()
        {
            using (var httpResponse = (System.Net.HttpWebResponse)this.request.GetResponse())
            using (var streamReader = new System.IO.StreamReader(httpResponse.GetResponseStream()))
            {
                return streamReader.ReadToEnd();
            }
        }
    }
}
