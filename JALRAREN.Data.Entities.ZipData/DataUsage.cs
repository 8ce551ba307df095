using System.Collections.Generic;
using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    /// <summary>
    /// An account's data plan and what has been used of it; DataRequests is filled only when the
    /// request list was asked for.
    /// </summary>
    [DataContract]
    public class DataUsage
    {
        [DataMember]
        public string DataplanName { get; set; }
        [DataMember]
        public long DataplanLimit { get; set; }
        [DataMember]
        public long TotalUsed { get; set; }
        [DataMember]
        public long TotalRemaining { get; set; }
        [DataMember]
        public string UsageRange { get; set; }
        [DataMember]
        public bool IsSubscription { get; set; }
        [DataMember]
        public IList<DataRequest> DataRequests { get; set; }
    }
}
