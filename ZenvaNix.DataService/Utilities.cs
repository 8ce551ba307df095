/*
 * Verifies a list of address data points, answering from a shared cache where it can and sending
 * only the rest to the service in one POST. A cache key is "VerifyAddress:" plus the trimmed,
 * upper-cased point, so lookups ignore case and surrounding spaces. Fresh responses are cached and
 * then merged with the cached ones in the caller's order. The result is a DataSet whose first
 * table holds data usage and whose second holds one row per answered point.
 */
namespace ZenvaNix.DataService
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using JALRAREN.Common.Extensions;
    using Newtonsoft.Json;

    public class Utilities : ServiceBase
    {
        public Utilities()
            : base()
        {
        }

        /// <summary>
        /// When overrideCache is true, the cache is not read, every distinct point is requested,
        /// and each response overwrites its cache entry.
        /// </summary>
        public DataSet VerifyAddress(string username, string password, IList<string> dataPoints, bool overrideCache = false)
        {
            IList<JALRAREN.Data.Entities.ZipData.AddressDataPoint> cachedObjects = new List<JALRAREN.Data.Entities.ZipData.AddressDataPoint>();

            // remove duplicates
            IList<string> requestPoints = dataPoints.Distinct().ToList();

            // if we're overriding their cache, no point in taking time to figure out what we have or not
            if (!overrideCache)
            {
                // find out which points are already cached
                IList<string> removals = new List<string>();
                // This walks the original list, so a repeated point adds its cached object and its
                // removal key more than once.
                dataPoints.ForEach(point =>
                {
                    var obj = JALRAREN.Common.Caching.GlobalCaching.GlobalCachingProvider.Instance.GetItem(string.Format("{0}:{1}", "VerifyAddress", point.Trim().ToUpper()));
                    if (obj != null)
                    {
                        cachedObjects.Add((JALRAREN.Data.Entities.ZipData.AddressDataPoint)obj);
                        removals.Add(point.Trim().ToUpper());
                    }
                });

                removals.ForEach(point =>
                {
                    try
                    {
                        // Single throws when no request point matches, or when more than one does,
                        // and the exception is swallowed. For example, " a" and "A" both normalize
                        // to "A", so neither is removed and both are requested.
                        requestPoints.Remove(requestPoints.Single(x => x.Trim().ToUpper() == point.Trim().ToUpper()));
                    }
                    catch (Exception)
                    {
                    }
                });
            }

            JALRAREN.Data.Entities.ZipData.VerifyAddressResponse verifyAddressResponse = null;

            // only make the request if we have points to request
            if (requestPoints.Count() != 0)
            {
                this.CreatePostRequest("/utilities.svc/json/verifyaddress/", ContentType.Json, username, password);
                // The timeout is two minutes, in milliseconds.
                this.request.Timeout = 120000;

                var requestBody = JsonConvert.SerializeObject(requestPoints);

                using (var streamWriter = new System.IO.StreamWriter(this.request.GetRequestStream()))
                {
                    streamWriter.Write(requestBody);
                    streamWriter.Flush();
                    // The request stream has to be closed before GetResponse is called.
                    streamWriter.Close();

                    var httpResponse = (System.Net.HttpWebResponse)this.request.GetResponse();
                    using (var streamReader = new System.IO.StreamReader(httpResponse.GetResponseStream()))
                    {
                        var json = streamReader.ReadToEnd();

                        verifyAddressResponse = JsonConvert.DeserializeObject<JALRAREN.Data.Entities.ZipData.VerifyAddressResponse>(json);
                    }
                }

                verifyAddressResponse.Responses.ForEach(response =>
                {
                    var obj = JALRAREN.Common.Caching.GlobalCaching.GlobalCachingProvider.Instance.GetItem(string.Format("{0}:{1}", "VerifyAddress", response.DataPointRequest.Trim().ToUpper()));
                    // A response is added to the cache when its key is not present yet, and replaces
                    // the cached entry when overrideCache is true.
                    if (obj == null || overrideCache)
                    {
                        JALRAREN.Common.Caching.GlobalCaching.GlobalCachingProvider.Instance.AddItem(string.Format("{0}:{1}", "VerifyAddress", response.DataPointRequest.Trim().ToUpper()), response);
                    }
                });
            }

            // combine data with the cache, we want to maintain that data order
            var combinedResponses = new List<JALRAREN.Data.Entities.ZipData.AddressDataPoint>();
            // This walks the caller's list rather than the distinct one, so duplicate input points
            // give duplicate rows, and points with no answer are left out.
            dataPoints.ForEach(point =>
            {
                // A cached answer wins over a fresh one. When overrideCache is true, cachedObjects
                // is empty, so only fresh answers are used.
                var cachedPoint = cachedObjects.Where(item => item.DataPointRequest.Trim().ToUpper() == point.Trim().ToUpper()).FirstOrDefault();
                if (cachedPoint != null)
                {
                    combinedResponses.Add(cachedPoint);
                }
                else
                {
                    var verifiedPoint = verifyAddressResponse.Responses.Where(item => item.DataPointRequest.Trim().ToUpper() == point.Trim().ToUpper()).FirstOrDefault();
                    if (verifiedPoint != null)
                    {
                        combinedResponses.Add(verifiedPoint);
                    }
                }
            });

            var dataUsageList = new List<JALRAREN.Data.Entities.ZipData.DataUsage>();
            // When nothing was requested, a DataUsage marked CACHED takes the place of the
            // service's usage record.
            if (requestPoints.Count() != 0)
            {
                dataUsageList.Add(verifyAddressResponse.DataUsage);
            }
            else
            {
                var dataUsage = new JALRAREN.Data.Entities.ZipData.DataUsage();
                dataUsage.UsageRange = "CACHED";
                dataUsageList.Add(dataUsage);
            }

            // The table order is fixed: usage first, responses second.
            var returnDataSet = new DataSet
            {
                Tables =
                {
                    dataUsageList.ToDataTable(), 
                    combinedResponses.ToDataTable()
                }
            };

            return returnDataSet;
        }
    }
}
