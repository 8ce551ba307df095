/*
 * Fetches two lists from the zip data service with authenticated GET requests and returns each one
 * as a DataTable. Each method has the base class build this.request for a JSON endpoint, reads the
 * whole response body as a string, deserializes it with Json.NET into a typed list, and hands that
 * list to ToDataTable.
 */
namespace ZenvaNix.DataService
{
    using System.Collections.Generic;
    using System.Data;
    using JALRAREN.Common.Extensions;
    using Newtonsoft.Json;

    public class DataFeeds : ServiceBase
    {
        public DataFeeds()
            : base()
        {
        }

        public DataTable GetDataFeeds(string username, string password)
        {
            // This must run before this.request is read, because the base class replaces that
            // field on every call.
            this.CreateGetRequest("/datafeeds.svc/json/getdatafeeds/", ContentType.Json, username, password);

            IList<JALRAREN.Data.Entities.ZipData.DataFeed> dataFeeds = null;
            // GetResponse throws a WebException for error statuses, so a failed call reaches the
            // caller as an exception.
            using (var httpResponse = (System.Net.HttpWebResponse)this.request.GetResponse())
            using (var streamReader = new System.IO.StreamReader(httpResponse.GetResponseStream()))
            {
                var json = streamReader.ReadToEnd();

                dataFeeds = JsonConvert.DeserializeObject<IList<JALRAREN.Data.Entities.ZipData.DataFeed>>(json);
            }

            return dataFeeds.ToDataTable();
        }

        public DataTable GetAddressFields(string username, string password)
        {
            this.CreateGetRequest("/datafeeds.svc/json/getaddressfields/", ContentType.Json, username, password);

            IList<JALRAREN.Data.Entities.ZipData.AddressField> addressFields = null;

            using (var httpResponse = (System.Net.HttpWebResponse)this.request.GetResponse())
            using (var streamReader = new System.IO.StreamReader(httpResponse.GetResponseStream()))
            {
                var json = streamReader.ReadToEnd();

                addressFields = JsonConvert.DeserializeObject<IList<JALRAREN.Data.Entities.ZipData.AddressField>>(json);
            }

            return addressFields.ToDataTable();
        }
    }
}
