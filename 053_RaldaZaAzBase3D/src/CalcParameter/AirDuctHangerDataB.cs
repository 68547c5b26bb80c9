/*
 * Describes one row of the duct hanger factor table: a size interval, a wall-thickness interval
 * and the factor that applies inside both. The intervals are edited as text through SizeRange and
 * ThicknessRange, whose setters parse and validate a whole range and then set both bounds
 * together. The numeric bound properties are read-only and hidden from property grids.
 * AirDuctHangerManagerB reads the bounds and Factor when it matches a duct, and it rebuilds the
 * range strings when loading from XML. Rows sort by start size, then by start thickness.
 */
using System;
using System.Text.RegularExpressions;
using System.ComponentModel;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.CalcParameter
{
    public class AirDuctHangerDataB : IComparable<AirDuctHangerDataB>, ICopyFrom<AirDuctHangerDataB>
    {
        /// <summary>
        /// Until ranges are assigned, a new row covers 0＜size≤4000 and 0 to 10 mm of thickness,
        /// with factor 3.912.
        /// </summary>
        private ushort _startSize = 0;
        private ushort _endSize = 4000;
        private double _startThickness = 0;
        private double _endThickness = 10;
        private double _factor = 3.912;

        [Browsable(false)]
        public CrossSectionSizType SizeType { get; set; }
        [Browsable(false)]
        public UInt16 EndSize { get { return _endSize; } }
        [Browsable(false)]
        public UInt16 StartSize { get { return _startSize; } }
        [Browsable(false)]
        public double EndThickness { get { return _endThickness; } }
        [Browsable(false)]
        public double StartThickness { get { return _startThickness; } }

        [DisplayName("风管尺寸(mm)"), Description("风管尺寸范围，用于指示一定范围的风管尺寸支架系数取值")]
        public string SizeRange
        {
            // The middle symbol is the SizeType enum's name, so a diameter row reads like
            // 0＜直径≤4000, while the bounds come from the fields.
            get { return _startSize + "＜" + SizeType.ToString() + "≤" + _endSize; }
            set
            {
                // Only groups A and C of the match are used as bounds, and this setter never
                // changes SizeType.
                Match mh = AzRegex.RgxIntValueRange.Match(value.Trim());
                if (!mh.Success) throw new Exception("风管尺寸输入不合法，格式如：0＜D(b)≤200");
                ushort startCaliber;
                ushort endCaliber;
                // ushort.TryParse fails above 65535, which ends in the same exception as a
                // reversed range. Equal bounds are accepted. Both fields are assigned only after
                // both parse, so a rejected input leaves the old range intact.
                if (ushort.TryParse(mh.Groups["A"].Value, out startCaliber) && ushort.TryParse(mh.Groups["C"].Value, out endCaliber) && startCaliber <= endCaliber)
                {
                    _startSize = startCaliber;
                    _endSize = endCaliber;
                }
                else
                {
                    throw new Exception("输入的风管尺寸太大或风管终止尺寸小于起始尺寸！");
                }
            }
        }
        [DisplayName("风管厚度(mm)"), Description("风管厚度范围，用于指示一定范围的风管厚度支架系数取值")]
        public string ThicknessRange
        {
            get
            {
                // A zero start is shown with ≤, in line with AirDuctHangerManagerB.Calculate,
                // which counts a duct of zero thickness as inside such a row.
                if(_startThickness==0)
                    return _startThickness + "≤δ≤" + _endThickness;
                else
                    return _startThickness + "＜δ≤" + _endThickness;
            }
            set
            {
                Match mh = AzRegex.RgxDblValueRange.Match(value.Trim());
                if (!mh.Success) throw new Exception("风管厚度值输入不合法，格式如：0＜δ≤1.5");
                // Both bounds are rounded to three decimals before they are compared, so 1.2004 is
                // stored as 1.2.
                double startThickness = Math.Round(double.Parse(mh.Groups["A"].Value), 3);
                double endThickness = Math.Round(double.Parse(mh.Groups["C"].Value), 3);
                if (endThickness >= startThickness)
                {
                    _startThickness = startThickness;
                    _endThickness = endThickness;
                }
                else
                {
                    throw new Exception("输入的风管厚度值太大或风管终止厚度值小于起始厚度值！");
                }
            }
        }
        [DisplayName("系数"), Description("由当前风管尺寸范围和风管厚度范围所确定的风管支架换算系数值")]
        public double Factor
        {
            get { return _factor; }
            set
            {
                // The value is rounded to five places first. Zero is accepted and only negatives
                // throw.
                value = Math.Round(value, 5);
                if (value < 0) throw new Exception("风管支吊架系数不能为小于0的数值！");
                _factor = value;
            }
        }

        #region 公开方法
        public void CopyFrom(AirDuctHangerDataB otherData)
        {
            if (otherData == null) return;
            _startSize = otherData._startSize;
            _endSize = otherData._endSize;
            _startThickness = otherData._startThickness;
            _endThickness = otherData._endThickness;
            // Bounds are copied straight into the fields, which skips the range parsing. Factor
            // passes through its setter again.
            Factor = otherData.Factor;
            SizeType = otherData.SizeType;
        }
        public bool IsMatch(double size, double thickness)
        {
            // Both intervals are open at the start and closed at the end. A duct of thickness 0
            // checked against a 0 to 10 row therefore returns false here.
            if (_startSize < size && _endSize >= size && _startThickness < thickness && _endThickness >= thickness)
            {
                return true;
            }
            return false;
        }
        public override string ToString()
        {
            return SizeRange + "," + ThicknessRange + ":" + _factor.ToString();
        }
        #endregion
        #region IComparable
        int IComparable<AirDuctHangerDataB>.CompareTo(AirDuctHangerDataB other)
        {
            // Orders rows by start size, then by start thickness. End bounds and factor are
            // ignored, so rows that differ only there compare equal.
            int iResult = _startSize.CompareTo(other._startSize);
            if (iResult == 0)
            {
                iResult = _startThickness.CompareTo(other._startThickness);
            }
            return iResult;
        }
        #endregion
    }
}
