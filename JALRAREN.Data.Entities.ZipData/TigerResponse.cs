/*
 * Bundles a list of TigerDataPoint records with a DataUsage value so both serialize as one
 * response. The parameterless constructor leaves both null.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    [DataContract]
    public class TigerResponse 
    {
        public TigerResponse()
        {
        }

        /// <summary>
        /// The list is kept by reference, so later changes made by the caller show in the response.
        /// </summary>
        public TigerResponse(IList<TigerDataPoint> data, DataUsage dataUsage)
        {
            Responses = data;
            DataUsage = dataUsage;
        }

        private IList<TigerDataPoint> _responses;
        [DataMember]
        public IList<TigerDataPoint> Responses
        {
            get { return _responses; }
            set { _responses = value; }
        }

        private DataUsage _dataUsage;
        [DataMember]
        public DataUsage DataUsage
        {
            get { return _dataUsage; }
            set { _dataUsage = value; }
        }
    }
}
