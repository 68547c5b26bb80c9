/*
 * Describes one row of the hanger paint factor table: a diameter or long-side interval, a
 * wall-thickness interval and the factor applied to surface area inside both. Bounds are set only
 * through the text range setters, which validate and then assign both ends together.
 * AirDuctHangerPaintManagerB matches ducts against the numeric bounds and stores the range strings
 * in XML.
 */
using RaldaZa.NetExtension;
using System;
using System.Text.RegularExpressions;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.CalcParameter
{
    public class AirDuctHangerPaintB : ICopyFrom<AirDuctHangerPaintB>
    {
        /// <summary>
        /// A new row starts as 0＜D(b)≤320 with 0 to 1.2 mm of thickness and factor 2.446.
        /// </summary>
        private ushort _starCaliber = 0;
        private ushort _endCaliber = 320;
        private double _startThickness = 0;
        private double _endThickness = 1.2;
        private double _value = 2.446;

        [Browsable(false)]
        public CrossSectionSizType SizeType { get; set; }
        [Browsable(false)]
        public UInt16 EndCaliber { get { return _endCaliber; } }
        [Browsable(false)]
        public UInt16 StartCaliber { get { return _starCaliber; } }
        [Browsable(false)]
        public double EndThickness { get { return _endThickness; } }
        [Browsable(false)]
        public double StartThickness { get { return _startThickness; } }

        [DisplayName("风管直径D或长边尺寸b(mm)")]
        public string SizeRange
        {
            // Unlike the hanger factor row, the middle symbol here is fixed text and does not
            // follow SizeType.
            get { return _starCaliber + "＜D(b)≤" + _endCaliber; }
            set
            {
                // Both bounds come from groups A and C. They are assigned only after both parse
                // and the start does not exceed the end; otherwise the old range stays and an
                // exception is thrown.
                Match mh = AzRegex.RgxIntValueRange.Match(value.Trim());
                if (!mh.Success) throw new Exception("管道尺寸输入不合法，格式如0＜D(b)≤200");
                ushort startCaliber;
                ushort endCaliber;
                if (ushort.TryParse(mh.Groups["A"].Value, out startCaliber) && ushort.TryParse(mh.Groups["C"].Value, out endCaliber) && startCaliber <= endCaliber)
                {
                    _starCaliber = startCaliber;
                    _endCaliber = endCaliber;
                }
                else
                {
                    throw new Exception("输入的管道尺寸太大或管道的终止尺寸小于起始尺寸！");
                }
            }
        }
        [DisplayName("风管壁厚(mm)")]
        public string ThicknessRange
        {
            // The start is always shown with ＜, in line with the strict thickness check in
            // AirDuctHangerPaintManagerB.Calculate.
            get { return _startThickness + "＜δ≤" + _endThickness; }
            set
            {
                Match mh = AzRegex.RgxDblValueRange.Match(value.Trim());
                if (!mh.Success) throw new Exception("风管厚度值输入不合法，格式如：0＜δ≤1.5");
                // Both bounds are rounded to three decimals before the order check.
                double startThickness = Math.Round(double.Parse(mh.Groups["A"].Value), 3);
                double endThickness = Math.Round(double.Parse(mh.Groups["C"].Value), 3);
                if (endThickness >= startThickness)
                {
                    _startThickness = startThickness;
                    _endThickness = endThickness;
                }
                else
                {
                    throw new Exception("输入的管道尺寸太大或管道的终止尺寸小于起始尺寸！");
                }
            }
        }
        [DisplayName("系数")]
        public double Value
        {
            get { return _value; }
            set
            {
                // The value is rounded to five places. Zero is accepted and only negatives throw.
                value = Math.Round(value, 5);
                if (value >= 0)
                {
                    _value = value;
                }
                else
                    throw new Exception("风管支吊架的刷漆系数必须为一个大于0的数值！");
            }
        }
        public void CopyFrom(AirDuctHangerPaintB otherData)
        {
            if (otherData == null) return;
            _starCaliber = otherData._starCaliber;
            _endCaliber = otherData._endCaliber;
            _startThickness = otherData._startThickness;
            _endThickness = otherData._endThickness;
            // Copies the fields directly, bypassing every setter check and all rounding.
            _value = otherData._value;
            SizeType = otherData.SizeType;
        }
    }
}
