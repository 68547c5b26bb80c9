using System.Collections.Generic;

namespace FENLALIO.Model
{
    /// <summary>
    /// APP设置类
    /// </summary>
    sealed class AppKeyToDays
    {
        /// <summary>
        /// 键名
        /// </summary>
        public string KeyId { get; set; }
        /// <summary>
        /// 键值
        /// </summary>
        public string KeyValue { get; set; }
        /// <summary>
        /// 天数
        /// </summary>
        public int Days { get; set; }
        /// <summary>
        /// 专业标识
        /// </summary>
        public IList<SpecialtyType> SpecialtyTypes { get; set; }
        /// <summary>
        /// 初始化
        /// </summary>
        public AppKeyToDays(string id, string value, int day, IList<SpecialtyType> specialties)
        {
            // The list is stored as given, not copied, so later changes by the caller show through
            // here; null is also kept.
            KeyId = id;
            KeyValue = value;
            // No check is made, so zero or negative day counts are stored unchanged.
            Days = day;
            SpecialtyTypes = specialties;
        }
    }
}
