/*
 * Data contract for an address-verification answer. It adds the sent address and the returned
 * address parts to BaseDataPoint. Every member is a string and carries DataMember, so each one is
 * serialized. Through ToDataTable, each member becomes a string column, and an unset value becomes
 * DBNull.
 */
using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    /// <summary>
    /// One verified address: what was sent (AddressIn, CityStateZipIn) and what the service found.
    /// </summary>
    [DataContract]
    public class AddressDataPoint : BaseDataPoint
    {
        [DataMember]
        public string AddressIn { get; set; }
        [DataMember]
        public string CityStateZipIn { get; set; }
        [DataMember]
        public string AddressOut { get; set; }
        [DataMember]
        public string StreetAddressOut { get; set; }
        [DataMember]
        public string SuiteOut { get; set; }
        [DataMember]
        public string CityStateZipOut { get; set; }
        [DataMember]
        public string FullAddressOut { get; set; }
        [DataMember]
        public string City { get; set; }
        [DataMember]
        public string State { get; set; }
        [DataMember]
        public string Zipcode { get; set; }
        [DataMember]
        public string Zip4 { get; set; }
        [DataMember]
        public string AddressType { get; set; }
        [DataMember]
        public string County { get; set; }
        [DataMember]
        public string CountyFIPS { get; set; }
        [DataMember]
        public string StateFIPS { get; set; }
        [DataMember]
        public string TimeZone { get; set; }
        [DataMember]
        public string DPBC { get; set; }
        [DataMember]
        public string CongressionalDistrict { get; set; }
        [DataMember]
        public string NineDigitZipcode { get; set; }
    }
}
