// Stand-in for the vendor's ZipData web service, which can't be had here: a small HTTP server on
// 127.0.0.1 that answers every call the ZenvaNix.DataService client makes, from the records in
// data.json. It checks each request's credentials against its accounts, answers one data point
// per requested point in order, counts what it answers against the account's plan, and, standing
// in for a licence server, refuses every licence.
//   mono ZipDataService.exe PORT [DATAFILE]
// Point the client at it with ZIPDATA_SERVICE_URL=http://127.0.0.1:PORT/JALRAREN.Services.ZipData
// It also answers the SOAP calls of the registration service (ZenvaNixFunctions, at
// ZENVANIXDATA_SERVICE_URL=http://127.0.0.1:PORT/ZenvaNixData/ZenvaNixFunctions.asmx): as a
// licence server it refuses every registration and licence ("Not Registered"); as a sign-up
// service it records each demo request and answers from what it holds.
namespace ZipDataService
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Text;
    using System.Xml.Linq;
    using JALRAREN.Data.Entities.ZipData;
    using Newtonsoft.Json;

    public class Account
    {
        public string Username { get; set; }
        public string Password { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string CompanyName { get; set; }
        public string DataplanName { get; set; }
        public long DataplanLimit { get; set; }
        public bool IsSubscription { get; set; }
        [JsonIgnore]
        public List<DataRequest> Requests = new List<DataRequest>();
    }

    public class Store
    {
        public List<Account> Accounts { get; set; }
        public List<DataFeed> Feeds { get; set; }
        public List<AddressField> AddressFields { get; set; }
        public List<Zip4DataPoint> Zip4 { get; set; }
        public List<CanadianDataPoint> Canadian { get; set; }
        public List<TigerDataPoint> Tiger { get; set; }
        public List<AddressDataPoint> Addresses { get; set; }
    }

    public static class Program
    {
        private const string Scheme = "JALRARENZipDataRequest";
        private static Store store;

        public static void Main(string[] args)
        {
            var dataFile = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.json");
            store = JsonConvert.DeserializeObject<Store>(File.ReadAllText(dataFile));

            var listener = new HttpListener();
            listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/", args[0]));
            listener.Start();
            Console.WriteLine("ZipData service stand-in listening on http://127.0.0.1:{0}/", args[0]);
            while (true)
            {
                var context = listener.GetContext();
                try
                {
                    lock (store)
                    {
                        Answer(context);
                    }
                }
                catch (Exception ex)
                {
                    Write(context.Response, 500, ex.Message);
                }
            }
        }

        private static void Answer(HttpListenerContext context)
        {
            var path = context.Request.Url.AbsolutePath.ToLowerInvariant();
            if (path.EndsWith(".asmx"))
            {
                Registration.Answer(context);
                return;
            }

            var account = Authenticate(context.Request.Headers["Authorization"]);
            if (account == null)
            {
                Write(context.Response, 401, "Unauthorized");
                return;
            }

            object result;
            if (path.EndsWith("/datafeeds.svc/json/getdatafeeds/"))
                result = store.Feeds;
            else if (path.EndsWith("/datafeeds.svc/json/getaddressfields/"))
                result = store.AddressFields;
            else if (path.Contains("/account.svc/json/readlicense/"))
                result = new License
                {
                    IsActive = false,
                    Message = "No licence: the licence server stand-in refuses every licence",
                    FirstName = account.FirstName,
                    LastName = account.LastName,
                    CompanyName = account.CompanyName,
                    AvailableFeeds = string.Join(",", store.Feeds.Select(f => f.FeedName).Distinct())
                };
            else if (path.EndsWith("/account.svc/json/readusage/true/"))
                result = Usage(account, true);
            else if (path.EndsWith("/account.svc/json/readusage/false/"))
                result = Usage(account, false);
            else if (path.EndsWith("/zipdata.svc/json/getzip4/"))
                result = Answer(account, "JALRARENZip4Data", store.Zip4, ReadPoints(context.Request), (points, usage) => new Zip4Response(points, usage));
            else if (path.EndsWith("/zipdata.svc/json/getcanadian/"))
                result = Answer(account, "JALRARENCanadianData", store.Canadian, ReadPoints(context.Request), (points, usage) => new CanadianResponse(points, usage));
            else if (path.EndsWith("/zipdata.svc/json/gettiger/"))
                result = Answer(account, "JALRARENTigerData", store.Tiger, ReadPoints(context.Request), (points, usage) => new TigerResponse(points, usage));
            else if (path.EndsWith("/utilities.svc/json/verifyaddress/"))
                result = Answer(account, "AddressVerification", store.Addresses, ReadPoints(context.Request), (points, usage) => new VerifyAddressResponse(points, usage));
            else
            {
                Write(context.Response, 404, "Not Found");
                return;
            }

            Write(context.Response, 200, JsonConvert.SerializeObject(result));
        }

        private static Account Authenticate(string header)
        {
            if (header == null || !header.StartsWith(Scheme))
                return null;
            try
            {
                var credentials = Encoding.ASCII.GetString(Convert.FromBase64String(header.Substring(Scheme.Length).Trim()));
                var colon = credentials.IndexOf(':');
                return store.Accounts.FirstOrDefault(a => colon > 0
                    && string.Equals(a.Username, credentials.Substring(0, colon), StringComparison.OrdinalIgnoreCase)
                    && a.Password == credentials.Substring(colon + 1));
            }
            catch (FormatException)
            {
                return null;
            }
        }

        private static List<string> ReadPoints(HttpListenerRequest request)
        {
            using (var reader = new StreamReader(request.InputStream))
            {
                return JsonConvert.DeserializeObject<List<string>>(reader.ReadToEnd()) ?? new List<string>();
            }
        }

        /// <summary>
        /// One answer per requested point, in order: a copy of the record it holds for the point,
        /// or one with only error_message. Each point counts against the account's plan.
        /// </summary>
        private static TResponse Answer<T, TResponse>(Account account, string feedName, List<T> records, List<string> points, Func<IList<T>, DataUsage, TResponse> respond)
            where T : BaseDataPoint, new()
        {
            var feed = store.Feeds.FirstOrDefault(f => f.FeedName == feedName);
            var answers = new List<T>();
            foreach (var point in points)
            {
                var key = Normalize(point);
                var record = records.FirstOrDefault(r => Normalize(r.DataPointRequest) == key);
                var answer = record != null
                    ? JsonConvert.DeserializeObject<T>(JsonConvert.SerializeObject(record))
                    : new T { error_message = string.Format("No data found for '{0}'", point) };
                answer.DataPointRequest = point;
                answers.Add(answer);
                account.Requests.Add(new DataRequest { FeedId = feed != null ? feed.FeedId : 0, FeedName = feedName, DataPoint = point, DateRequested = DateTime.Now });
            }
            return respond(answers, Usage(account, false));
        }

        private static string Normalize(string point)
        {
            return string.Join(" ", (point ?? string.Empty).ToUpperInvariant().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)).Replace(" ;", ";").Replace("; ", ";");
        }

        private static DataUsage Usage(Account account, bool includeRequests)
        {
            var firstDay = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1);
            return new DataUsage
            {
                DataplanName = account.DataplanName,
                DataplanLimit = account.DataplanLimit,
                TotalUsed = account.Requests.Count,
                TotalRemaining = account.DataplanLimit - account.Requests.Count,
                UsageRange = string.Format("{0:MM/dd/yyyy} - {1:MM/dd/yyyy}", firstDay, firstDay.AddMonths(1).AddDays(-1)),
                IsSubscription = account.IsSubscription,
                DataRequests = includeRequests ? account.Requests.ToList() : null
            };
        }

        public static void Write(HttpListenerResponse response, int status, string body)
        {
            var bytes = Encoding.UTF8.GetBytes(body);
            response.StatusCode = status;
            response.ContentType = "application/json";
            response.ContentLength64 = bytes.Length;
            response.OutputStream.Write(bytes, 0, bytes.Length);
            response.Close();
        }
    }

    /// <summary>
    /// The registration service's SOAP calls. Each demo request is recorded with the customer id
    /// and password it was given; an e-mail already held is refused with ReasonID 1.
    /// </summary>
    public static class Registration
    {
        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private static readonly XNamespace Service = "http://jalraren.example/ZenvaNixData/";
        private static readonly List<XElement> Customers = new List<XElement>();

        public static void Answer(HttpListenerContext context)
        {
            XElement call;
            using (var reader = new StreamReader(context.Request.InputStream))
            {
                call = XDocument.Parse(reader.ReadToEnd()).Root.Element(Soap + "Body").Elements().First();
            }
            Func<string, string> arg = name => (string)call.Element(Service + name) ?? string.Empty;
            var method = call.Name.LocalName;
            Console.WriteLine("{0} {1}", method, string.Join(" ", call.Elements().Select(e => e.Name.LocalName + "=" + e.Value)));

            XElement result;
            switch (method)
            {
                case "CheckRegistration":
                case "CheckRegistrationByID":
                    result = Result(method, "Response", "Failed", "Reason", "Not Registered", "Password", "", "CustID", "0", "IsTrialPeriod", "false", "IsDisabled", "false");
                    break;
                case "GetLicenseDetails":
                    result = Result(method, "Response", "Failed", "AccountStatus", "Not Registered");
                    break;
                case "SubmitDemoRequestData":
                    var request = call.Element(Service + "RequestData");
                    var email = (string)request.Element(Service + "Email") ?? string.Empty;
                    var held = Customers.FirstOrDefault(c => string.Equals((string)c.Attribute("Email"), email, StringComparison.OrdinalIgnoreCase));
                    if (held != null)
                    {
                        result = Result(method, "Response", "false", "ReasonID", "1", "Reason", "A demo account already exists for " + email, "CustID", (string)held.Attribute("CustID"), "Password", "");
                        break;
                    }
                    held = new XElement("Customer", new XAttribute("Email", email), new XAttribute("CustID", 1001 + Customers.Count),
                        new XAttribute("Password", Guid.NewGuid().ToString("N").Substring(0, 10)), request.Elements().Select(e => new XAttribute(e.Name.LocalName, e.Value)).Where(a => a.Name != "Email"));
                    Customers.Add(held);
                    result = Result(method, "Response", "true", "ReasonID", "0", "Reason", "", "CustID", (string)held.Attribute("CustID"), "Password", (string)held.Attribute("Password"));
                    break;
                case "RemailActivationMemo":
                    var customer = Customers.FirstOrDefault(c => (string)c.Attribute("CustID") == arg("CustID"));
                    result = customer != null
                        ? Result(method, "Response", "true", "ReasonID", "0", "Reason", "The activation e-mail was sent again to " + (string)customer.Attribute("Email"), "CustID", arg("CustID"), "Password", "")
                        : Result(method, "Response", "false", "ReasonID", "4", "Reason", "No customer " + arg("CustID"), "CustID", arg("CustID"), "Password", "");
                    break;
                default:
                    Program.Write(context.Response, 500, "Unknown method " + method);
                    return;
            }

            var envelope = new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap),
                new XElement(Soap + "Body", new XElement(Service + (method + "Response"), result))));
            context.Response.ContentType = "text/xml; charset=utf-8";
            var bytes = Encoding.UTF8.GetBytes(envelope.Declaration + envelope.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        private static XElement Result(string method, params string[] members)
        {
            var result = new XElement(Service + (method + "Result"));
            for (var i = 0; i < members.Length; i += 2)
            {
                result.Add(new XElement(Service + members[i], members[i + 1]));
            }
            return result;
        }
    }
}
