/*
 * Pairs a base unit name with a table of other unit names and their conversion factors, which is
 * filled through AddConvertUnit and read through GetConverFactor. Because it is a struct holding a
 * Dictionary reference, copies share one table, and units added through any copy are seen by all
 * of them.
 */
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>单位换算数据。</summary>
    public struct UnitConvertData
    {
        #region 构造函数
        /// <summary>构造函数。</summary>
        /// <param name="baseUnit">基本单位。</param>
        internal UnitConvertData(string baseUnit)
        {
            _baseUnit = baseUnit;
            _convertUnitItem = new Dictionary<string, double>();
        }
        #endregion

        #region 属性
        /// <summary>获取基本单位。</summary>
        public string BaseUnit
        {
            get { return _baseUnit; }
        }

        /// <summary>获取换算单位及其换算系数。</summary>
        public Dictionary<string, double> ConvertUnitItem
        {
            get { return _convertUnitItem; }
        }
        #endregion

        #region 成员
        /// <summary>获取指定换算单位的换算系数，未定义时返回1。</summary>
        /// <param name="convertUnit">换算单位。</param>
        /// <returns>换算系数。</returns>
        public double GetConverFactor(string convertUnit)
        {
            double factor;
            // A unit missing from the table yields a factor of 1. Lookup uses the default string
            // comparer, so it is case-sensitive.
            if (_convertUnitItem.TryGetValue(convertUnit, out factor))
                return factor;
            else
                return 1;
        }

        /// <summary>返回基本单位。</summary>
        /// <returns>基本单位。</returns>
        public override string ToString()
        {
            return _baseUnit;
        }

        /// <summary>添加换算单位。</summary>
        /// <param name="convertUnit">换算单位。</param>
        /// <param name="convertFactor">换算系数。</param>
        internal void AddConvertUnit(string convertUnit, double convertFactor)
        {
            // Dictionary.Add throws ArgumentException when the unit is already present, so each
            // convert unit can be registered only once.
            _convertUnitItem.Add(convertUnit, convertFactor);
        }
        #endregion

        #region 私有成员
        private readonly string _baseUnit;
        private readonly Dictionary<string, double> _convertUnitItem;
        #endregion
    }
}
