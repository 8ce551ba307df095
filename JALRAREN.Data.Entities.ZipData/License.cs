using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    /// <summary>
    /// The licence of an account for one application version; AvailableFeeds is a comma list.
    /// </summary>
    [DataContract]
    public class License
    {
        [DataMember]
        public bool IsActive { get; set; }
        [DataMember]
        public string Message { get; set; }
        [DataMember]
        public string FirstName { get; set; }
        [DataMember]
        public string LastName { get; set; }
        [DataMember]
        public string CompanyName { get; set; }
        [DataMember]
        public string AvailableFeeds { get; set; }
    }
}
