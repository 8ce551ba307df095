/*
 * Pairs the Zip4DataPoint records of a reply with their DataUsage so both serialize together as
 * one data contract.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    [DataContract]
    public class Zip4Response 
    {
        /// <summary>
        /// Leaves both properties null until they are assigned.
        /// </summary>
        public Zip4Response()
        {
            
        }

        /// <summary>
        /// Both arguments are stored as given, with no null check and no copy of the list.
        /// </summary>
        public Zip4Response(IList<Zip4DataPoint> data, DataUsage dataUsage)
        {
            Responses = data;
            DataUsage = dataUsage;
        }

        private IList<Zip4DataPoint> _responses;
        [DataMember]
        public IList<Zip4DataPoint> Responses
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
