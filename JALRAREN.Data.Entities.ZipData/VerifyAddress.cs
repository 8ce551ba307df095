/*
 * Defines the data contracts for address verification. BaseDataPoint holds the request text,
 * usage, error message and exception that each derived point inherits, and Zip4DataPoint adds a
 * long set of location fields. AddressField pairs a field id and name with an exception, and
 * VerifyAddressResponse bundles a list of address points with one usage value.
 */
using System.Collections.Generic;

namespace JALRAREN.Data.Entities.ZipData
{
    using System.Runtime.Serialization;

    // data members for address verification

    [DataContract]
    public class AddressField
    {
        [DataMember]
        public int FieldId { get; set; }
        [DataMember]
        public string FieldName { get; set; }
        [DataMember]
        public RequestException RequestException { get; set; }
    }

    /// <summary>
    /// This base is itself marked as a data contract, so its members serialize together with those
    /// of derived contracts; DataContractSerializer writes base members before derived ones.
    /// </summary>
    [DataContract]
    public class BaseDataPoint
    {
        [DataMember]
        public string DataPointRequest { get; set; }

        [DataMember]
        public DataUsage DataUsage { get; set; }
        /// <summary>
        /// No Name is set on DataMember, so the property name becomes the element name, and this
        /// lowercase underscore spelling is what appears on the wire.
        /// </summary>
        [DataMember]
        public string error_message { get; set; }
        [DataMember]
        public RequestException RequestException { get; set; }
    }

    [DataContract]
    public class Zip4DataPoint : BaseDataPoint
    {
        /// <summary>
        /// Unlike most fields here, zip5 and finance_num are ints, so they serialize as numbers and
        /// hold 0 when absent from incoming data.
        /// </summary>
        [DataMember]
        public int zip5 { get; set; }
        [DataMember]
        public string crrtid { get; set; }
        [DataMember]
        public string predir { get; set; }
        [DataMember]
        public string sname { get; set; }
        [DataMember]
        public string ssuff { get; set; }
        [DataMember]
        public string postdir { get; set; }
        /// <summary>
        /// The _lo and _hi pairs are plain strings, so any range they form is neither parsed nor
        /// ordered here.
        /// </summary>
        [DataMember]
        public string hn_lo { get; set; }
        [DataMember]
        public string hn_hi { get; set; }
        [DataMember]
        public string hn_oe { get; set; }
        [DataMember]
        public string bldgname { get; set; }
        [DataMember]
        public string stetype { get; set; }
        [DataMember]
        public string stenum_lo { get; set; }
        [DataMember]
        public string stenum_hi { get; set; }
        [DataMember]
        public string stenum_oe { get; set; }
        [DataMember]
        public string zip4_lo { get; set; }
        [DataMember]
        public string zip4_hi { get; set; }
        [DataMember]
        public string basecode { get; set; }
        [DataMember]
        public string lacs { get; set; }
        [DataMember]
        public string govt { get; set; }
        [DataMember]
        public int finance_num { get; set; }
        [DataMember]
        public string statecode { get; set; }
        [DataMember]
        public string countyfips { get; set; }
        [DataMember]
        public string cd { get; set; }
        [DataMember]
        public string municipality { get; set; }
        [DataMember]
        public string urbanization { get; set; }
    }

    [DataContract]
    public class VerifyAddressResponse
    {
        public VerifyAddressResponse()
        {
        }

        /// <summary>
        /// Keeps the caller's list reference rather than a copy; the parameterless constructor
        /// leaves both properties null.
        /// </summary>
        public VerifyAddressResponse(IList<AddressDataPoint> data, DataUsage dataUsage)
        {
            Responses = data;
            DataUsage = dataUsage;
        }

        [DataMember]
        public IList<AddressDataPoint> Responses { get; set; }
        [DataMember]
        public DataUsage DataUsage { get; set; }
    }

}
