/*
 * Describes one specialty entry, with its ID, name, registration and expiry times and a version
 * number, each a plain property over a private field; UserInfo keeps a list of these.
 */
namespace FENLALIO.Model
{
    public sealed class SpecialtyInfo
    {
        private string _SpecialtyID;
        public string SpecialtyID
        {
            get { return _SpecialtyID; }
            set { _SpecialtyID = value; }
        }
        private string _SpecialtyName;
        public string SpecialtyName
        {
            get { return _SpecialtyName; }
            set { _SpecialtyName = value; }
        }
        /// <summary>
        /// Both times are kept as strings, so nothing here parses them, checks their format or
        /// compares expiry with registration.
        /// </summary>
        private string _RegisterTime;
        public string RegisterTime
        {
            get { return _RegisterTime; }
            set { _RegisterTime = value; }
        }
        private string _OverdueTime;
        public string OverdueTime
        {
            get { return _OverdueTime; }
            set { _OverdueTime = value; }
        }
        /// <summary>
        /// 0 until assigned.
        /// </summary>
        private int _Versions;
        public int Versions
        {
            get { return _Versions; }
            set { _Versions = value; }
        }

    }
}
