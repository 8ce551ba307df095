/*
 * Builds the HttpWebRequest that the service classes send. A subclass calls CreateGetRequest or
 * CreatePostRequest, which store the path, content type and Base64 credentials in fields and then
 * build this.request from them. The subclass then sends that request itself. Every call replaces
 * this.request, so each request must be used before the next one is created.
 */
namespace ZenvaNix.DataService
{
    using System;
    using System.IO;
    using System.Net;
    using System.Text;

    public class ServiceBase
    {
        protected enum ContentType
        {
            [Name("application/json")]
            Json,
            [Name("application/xml")]
            Xml
        }

        private string _RequestUri;
        private string _credentials;
        private ContentType _contentType;
        protected string _baseUrl;
        protected HttpWebRequest request;

        protected ServiceBase()
        {
            // The setting ZIPDATA_SERVICE_URL (environment) points the client at another service.
            this._baseUrl = Environment.GetEnvironmentVariable("ZIPDATA_SERVICE_URL") ?? "https://webspace.example/JALRAREN.Services.ZipData";
        }

        protected void CreateGetRequest(string Uri, ContentType contentType, string username, string password)
        {
            this._RequestUri = Uri;
            this._contentType = contentType;
            // For example, username "a" and password "b" give "a:b", which encodes to "YTpi".
            this._credentials = EncodeTo64(String.Format("{0}:{1}", username, password));

            this.CreateRequest("GET");
        }

        protected void CreatePostRequest(string Uri, ContentType contentType, string username, string password)
        {
            this._RequestUri = Uri;
            this._contentType = contentType;
            this._credentials = EncodeTo64(String.Format("{0}:{1}", username, password));

            this.CreateRequest("POST");
        }

        private void CreateRequest(string requestMethod)
        {
            try
            {
                // SecurityProtocol is a static setting, so this changes it for every request in
                // the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
            }
            catch (Exception)
            {
                // if these protocols are not supported here, the request goes on with the defaults.
            }

            this.request = (HttpWebRequest)WebRequest.Create(this._baseUrl + this._RequestUri);
            // GetName reads the Name attribute, so Json gives application/json.
            this.request.ContentType = this._contentType.GetName();
            this.request.Method = requestMethod;
            // The Base64 text follows the scheme name directly, with no space between them.
            this.request.Headers.Add("Authorization", "JALRARENZipDataRequest" + this._credentials);
        }

        public static string EncodeTo64(string input)
        {
            // Encoding.ASCII turns any non-ASCII character into a question mark before encoding.
            return Convert.ToBase64String(Encoding.ASCII.GetBytes(input));
        }
    }
}
