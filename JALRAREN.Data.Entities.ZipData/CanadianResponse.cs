/*
 * Wraps a list of Canadian postal-code results with one DataUsage value, so a single serialized
 * reply carries both.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    [DataContract]
    public class CanadianResponse
    {
        public CanadianResponse()
        {
        }

        /// <summary>
        /// Stores the list reference as given, without copying it.
        /// </summary>
        public CanadianResponse(IList<CanadianDataPoint> data, DataUsage dataUsage)
        {
            Responses = data;
            DataUsage = dataUsage;
        }

        [DataMember]
        public IList<CanadianDataPoint> Responses { get; set; }
        [DataMember]
        public DataUsage DataUsage { get; set; }
    }
}
