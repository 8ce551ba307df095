/*
 * Describes one data request: which feed, by id and name, which data point was asked for, and when
 * it was requested. Every property is a [DataMember], so all four travel when the object is
 * serialized.
 */
using System;
using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    [DataContract]
    public class DataRequest
    {
        
        private int _feedId;
        [DataMember]
        public int FeedId
        {
            get { return _feedId; }
            set { _feedId = value; }
        }

        private string _feedName;
        [DataMember]
        public string FeedName
        {
            get { return _feedName; }
            set { _feedName = value; }
        }

        private string _dataPoint;
        [DataMember]
        public string DataPoint
        {
            get { return _dataPoint; }
            set { _dataPoint = value; }
        }

        /// <summary>
        /// If never set, this stays DateTime.MinValue.
        /// </summary>
        private DateTime _dateRequested;
        [DataMember]
        public DateTime DateRequested
        {
            get { return _dateRequested; }
            set { _dateRequested = value; }
        }
    }
}
