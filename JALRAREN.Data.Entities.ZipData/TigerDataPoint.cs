/*
 * Holds one zip-level geographic record as a data contract, adding sixteen serialized properties
 * to those of BaseDataPoint. Each property only wraps a private field, with no checks. No Name is
 * given on DataMember, so the lowercase property names are the names used on the wire, and
 * renaming one changes the contract.
 */
using System.Runtime.Serialization;

namespace JALRAREN.Data.Entities.ZipData
{
    [DataContract]
    public class TigerDataPoint : BaseDataPoint
    {
        /// <summary>
        /// Held as an int, so leading zeros are dropped: 02134 is stored and serialized as 2134.
        /// </summary>
        private int _zipcode;
        [DataMember]
        public int zipcode
        {
            get { return _zipcode; }
            set { _zipcode = value; }
        }

        /// <summary>
        /// Also an int, so 0042 is held as 42. If unset it stays 0, which cannot be told apart from
        /// a real zero.
        /// </summary>
        private int _zip4;
        [DataMember]
        public int zip4
        {
            get { return _zip4; }
            set { _zip4 = value; }
        }

        private string _tlid;
        [DataMember]
        public string tlid
        {
            get { return _tlid; }
            set { _tlid = value; }
        }

        private string _carrierroute;
        [DataMember]
        public string carrierroute
        {
            get { return _carrierroute; }
            set { _carrierroute = value; }
        }

        /// <summary>
        /// State and county codes are ints too, so a leading zero is lost here just as with
        /// zipcode.
        /// </summary>
        private int _statecode;
        [DataMember]
        public int statecode
        {
            get { return _statecode; }
            set { _statecode = value; }
        }

        private int _countycode;
        [DataMember]
        public int countycode
        {
            get { return _countycode; }
            set { _countycode = value; }
        }

        private string _rlflag;
        [DataMember]
        public string rlflag
        {
            get { return _rlflag; }
            set { _rlflag = value; }
        }

        private string _censustracknumber;
        [DataMember]
        public string censustracknumber
        {
            get { return _censustracknumber; }
            set { _censustracknumber = value; }
        }

        private string _censusblocknumber;
        [DataMember]
        public string censusblocknumber
        {
            get { return _censusblocknumber; }
            set { _censusblocknumber = value; }
        }

        /// <summary>
        /// The from and to coordinates are kept as text, so nothing here parses or range-checks
        /// them. A value like 40.7128 passes through exactly as written, and an unset one stays
        /// null.
        /// </summary>
        private string _fromlatitude;
        [DataMember]
        public string fromlatitude
        {
            get { return _fromlatitude; }
            set { _fromlatitude = value; }
        }

        private string _fromlongitude;
        [DataMember]
        public string fromlongitude
        {
            get { return _fromlongitude; }
            set { _fromlongitude = value; }
        }

        private string _tolatitude;
        [DataMember]
        public string tolatitude
        {
            get { return _tolatitude; }
            set { _tolatitude = value; }
        }

        private string _tolongitude;
        [DataMember]
        public string tolongitude
        {
            get { return _tolongitude; }
            set { _tolongitude = value; }
        }

        /// <summary>
        /// Unset numeric fields such as this one serialize as 0, while unset string fields
        /// serialize as null.
        /// </summary>
        private int _pmsacode;
        [DataMember]
        public int pmsacode
        {
            get { return _pmsacode; }
            set { _pmsacode = value; }
        }

        private int _cmsacode;
        [DataMember]
        public int cmsacode
        {
            get { return _cmsacode; }
            set { _cmsacode = value; }
        }

        private string _multiplematchindicator;
        [DataMember]
        public string multiplematchindicator
        {
            get { return _multiplematchindicator; }
            set { _multiplematchindicator = value; }
        }
    }
}
