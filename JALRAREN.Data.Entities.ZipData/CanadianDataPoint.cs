/*
 * Describes one Canadian postal-code result: code, city, province name and abbreviation, and
 * coordinates, on top of the fields inherited from BaseDataPoint.
 */
using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    [DataContract]
    public class CanadianDataPoint : BaseDataPoint
    {
        [DataMember]
        public string postalcode { get; set; }
        [DataMember]
        public string cityname { get; set; }
        [DataMember]
        public string provincename { get; set; }
        [DataMember]
        public string provinceabbr { get; set; }
        /// <summary>
        /// Coordinates are carried as text, not numbers.
        /// </summary>
        [DataMember]
        public string latitude { get; set; }
        [DataMember]
        public string longitude { get; set; }
    }
}
