using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    /// <summary>
    /// A failure the service reports for one item.
    /// </summary>
    [DataContract]
    public class RequestException
    {
        [DataMember]
        public string Message { get; set; }
    }
}
