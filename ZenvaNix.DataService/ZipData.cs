/*
 * Fetches ZIP+4, Canadian and TIGER data points. The three public methods differ only in cache
 * name, endpoint and the response type Json.NET reads, and each passes a lambda that unpacks its
 * response into answers and usage. GetDataPoints does the shared work with the inherited request
 * field and the process-wide cache, so cached answers are shared by every ZipData instance in the
 * process.
 */
namespace ZenvaNix.DataService
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using JALRAREN.Common.Extensions;
    using JALRAREN.Data.Entities.ZipData;
    using Newtonsoft.Json;

    public class ZipData : ServiceBase
    {
        public ZipData()
            : base()
        {
        }

        public DataSet GetZip4(string username, string password, IList<string> dataPoints, bool overrideCache = false)
        {
            return GetDataPoints<Zip4DataPoint>("GetZip4", "/zipdata.svc/json/getzip4/", username, password, dataPoints, overrideCache, json =>
            {
                var response = JsonConvert.DeserializeObject<Zip4Response>(json);
                return Tuple.Create(response.Responses, response.DataUsage);
            });
        }

        public DataSet GetCanadian(string username, string password, IList<string> dataPoints, bool overrideCache = false)
        {
            return GetDataPoints<CanadianDataPoint>("GetCanadian", "/zipdata.svc/json/getcanadian/", username, password, dataPoints, overrideCache, json =>
            {
                var response = JsonConvert.DeserializeObject<CanadianResponse>(json);
                return Tuple.Create(response.Responses, response.DataUsage);
            });
        }

        public DataSet GetTiger(string username, string password, IList<string> dataPoints, bool overrideCache = false)
        {
            return GetDataPoints<TigerDataPoint>("GetTiger", "/zipdata.svc/json/gettiger/", username, password, dataPoints, overrideCache, json =>
            {
                var response = JsonConvert.DeserializeObject<TigerResponse>(json);
                return Tuple.Create(response.Responses, response.DataUsage);
            });
        }

        /// <summary>
        /// As Utilities.VerifyAddress: duplicates are sent once, points cached under the feed's
        /// name are not sent again unless overrideCache, and the answers come back in the caller's
        /// order. Table 0 holds the usage, table 1 the data points.
        /// </summary>
        private DataSet GetDataPoints<T>(string cacheName, string uri, string username, string password, IList<string> dataPoints, bool overrideCache, Func<string, Tuple<IList<T>, DataUsage>> readResponse)
            where T : BaseDataPoint
        {
            // The key ignores case and edge whitespace, and the feed name keeps feeds apart: "
            // ab12 " for GetZip4 becomes "GetZip4:AB12". A null point throws here.
            Func<string, string> cacheKey = point => string.Format("{0}:{1}", cacheName, point.Trim().ToUpper());
            var cache = JALRAREN.Common.Caching.GlobalCaching.GlobalCachingProvider.Instance;
            var found = new Dictionary<string, T>();

            // Distinct compares exact strings, so "ab12" and "AB12" are both sent when neither is
            // cached, even though they share one cache key.
            IList<string> requestPoints = dataPoints.Distinct().ToList();

            if (!overrideCache)
            {
                dataPoints.ForEach(point =>
                {
                    var obj = cache.GetItem(cacheKey(point)) as T;
                    if (obj != null)
                    {
                        found[point.Trim().ToUpper()] = obj;
                    }
                });
                // Drops every point whose normalised form was found in the cache, so only the
                // uncached distinct points go to the service.
                requestPoints = requestPoints.Where(point => !found.ContainsKey(point.Trim().ToUpper())).ToList();
            }

            DataUsage dataUsage;
            // When every point came from the cache, no HTTP call is made, and the usage row is
            // synthetic: UsageRange "CACHED" with zero counts.
            if (requestPoints.Count != 0)
            {
                this.CreatePostRequest(uri, ContentType.Json, username, password);
                // 120000 ms is two minutes, applied to both getting the request stream and getting
                // the response.
                this.request.Timeout = 120000;

                // Disposing the writer closes the request stream, and the body has to be complete
                // before GetResponse sends the request.
                using (var streamWriter = new System.IO.StreamWriter(this.request.GetRequestStream()))
                {
                    streamWriter.Write(JsonConvert.SerializeObject(requestPoints));
                }

                Tuple<IList<T>, DataUsage> response;
                using (var httpResponse = (System.Net.HttpWebResponse)this.request.GetResponse())
                using (var streamReader = new System.IO.StreamReader(httpResponse.GetResponseStream()))
                {
                    response = readResponse(streamReader.ReadToEnd());
                }

                // Answers are matched by the DataPointRequest they echo back, not by position. The
                // first answer for a normalised key wins in found. Every answer is cached,
                // whatever it contains.
                response.Item1.ForEach(point =>
                {
                    var key = point.DataPointRequest.Trim().ToUpper();
                    if (!found.ContainsKey(key))
                    {
                        found[key] = point;
                    }
                    // Without overrideCache, an entry already in the cache is kept. With
                    // overrideCache, the new answer replaces it.
                    if (overrideCache || cache.GetItem(cacheKey(point.DataPointRequest)) == null)
                    {
                        cache.AddItem(cacheKey(point.DataPointRequest), point);
                    }
                });
                dataUsage = response.Item2;
            }
            else
            {
                dataUsage = new DataUsage { UsageRange = "CACHED" };
            }

            var combinedResponses = new List<T>();
            // Builds one row per input point, duplicates included. A point with no answer gives no
            // row. Example: ["a","A","b"] with no answer for b gives two rows, both the answer
            // stored under "A".
            dataPoints.ForEach(point =>
            {
                T dataPoint;
                if (found.TryGetValue(point.Trim().ToUpper(), out dataPoint))
                {
                    combinedResponses.Add(dataPoint);
                }
            });

            // Table names come from the type names, so the first table is "DataUsage" with one
            // row, and the second is named after T.
            return new DataSet
            {
                Tables =
                {
                    new List<DataUsage> { dataUsage }.ToDataTable(),
                    combinedResponses.ToDataTable()
                }
            };
        }
    }
}
