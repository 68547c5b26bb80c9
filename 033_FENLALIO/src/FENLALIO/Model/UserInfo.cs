/*
 * Describes a user's account: opening and expiry dates as strings, a version and an experience
 * count as ints, and a list of SpecialtyInfo entries, all plain properties over private fields.
 */
using System.Collections.Generic;

namespace FENLALIO.Model
{
    public sealed class UserInfo
    {
        private string _RegisterTime;
        /// <summary>
        /// 开通日期
        /// </summary>
        public string RegisterTime
        {
            get { return _RegisterTime; }
            set { _RegisterTime = value; }
        }

        private string _OverdueTime;
        /// <summary>
        /// 到期日期
        /// </summary>
        public string OverdueTime
        {
            get { return _OverdueTime; }
            set { _OverdueTime = value; }
        }

        private int _Versions;
        public int Versions
        {
            get { return _Versions; }
            set { _Versions = value; }
        }
        private int _ExperienceNumber;
        public int ExperienceNumber
        {
            get { return _ExperienceNumber; }
            set { _ExperienceNumber = value; }
        }
        /// <summary>
        /// No list is created here, so SpecialtyList is null until a list is assigned, and callers
        /// must check for null before they iterate it.
        /// </summary>
        private List<SpecialtyInfo> _SpecialtyList;

        public List<SpecialtyInfo> SpecialtyList
        {
            get { return _SpecialtyList; }
            set { _SpecialtyList = value; }
        }
    }
}
