using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    /// <summary>
    /// One field of a data feed: a feed is the set of rows that share its FeedId.
    /// </summary>
    [DataContract]
    public class DataFeed
    {
        [DataMember]
        public int FeedId { get; set; }
        [DataMember]
        public string FeedName { get; set; }
        [DataMember]
        public int FieldId { get; set; }
        [DataMember]
        public string FieldName { get; set; }
        [DataMember]
        public string FieldDisplayName { get; set; }
    }
}
