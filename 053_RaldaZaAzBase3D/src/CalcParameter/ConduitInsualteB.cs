/*
 * Describes pipe insulation factor rows and the per-material lists that hold them. Each
 * ConduitInsulateDataB row pairs an integer size range and a decimal thickness range with a
 * factor, all edited as range text that the setters parse and check. ConduitInsulationMaterialB
 * keeps one material's rows along with its name and keyword, and reports the largest upper bounds
 * across those rows.
 */
using System;
using System.ComponentModel;
using System.Text.RegularExpressions;

using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 管道保温
    /// </summary>
    public class ConduitInsulateDataB
    {
        private ushort _starCaliber = 0;//风管起始尺寸
        private ushort _endCaliber = 15;//风管终止尺寸
        private double _startThickness = 0;//风管起始厚度
        private double _endThickness = 5;//风管终止厚度
        private double _value = 0.0005;//保温系数

        [Browsable(false)]
        public CrossSectionSizType SizeType
        {
            get;
            set;
        }

        [Browsable(false)]
        public ushort EndCaliber
        {
            get
            {
                return _endCaliber;
            }
        }

        [Browsable(false)]
        public ushort StartCaliber
        {
            get
            {
                return _starCaliber;
            }
        }

        [Browsable(false)]
        public double EndThickness
        {
            get
            {
                return _endThickness;
            }
        }

        [Browsable(false)]
        public double StartThickness
        {
            get
            {
                return _startThickness;
            }
        }

        [DisplayName("管道尺寸(mm)")]
        public string SizeRange
        {
            get
            {
                // Displays the range in the same 'start＜d≤end' shape that the setter accepts.
                return _starCaliber + "＜d≤" + _endCaliber;
            }
            set
            {
                // The integer range pattern must supply groups A and C, which are read as the
                // lower and upper bounds.
                Match match = AzRegex.RgxIntValueRange.Match(value.Trim());

                if (!match.Success)
                    throw new Exception(@"管道尺寸输入不合法，格式如0＜D(b)≤200");

                ushort startValue = 0, endValue = 0;
                // Both bounds must fit in a ushort (0 to 65535), and equal bounds are allowed. So
                // 100＜d≤100 is accepted, while 70000 or a descending range throws and leaves both
                // fields unchanged.
                if (ushort.TryParse(match.Groups["A"].Value, out startValue) &&
                    ushort.TryParse(match.Groups["C"].Value, out endValue) &&
                    startValue <= endValue)
                {
                    _starCaliber = startValue;
                    _endCaliber = endValue;
                }
                else
                {
                    throw new Exception(@"输入的管道尺寸太大或管道的终止尺寸小于起始尺寸！");
                }
            }
        }

        [DisplayName("管道厚度(mm)")]
        public string ThicknessRange
        {
            get
            {
                return _startThickness + "＜δ≤" + _endThickness;
            }
            set
            {
                Match match = AzRegex.RgxDblValueRange.Match(value.Trim());
                if (!match.Success)
                    throw new Exception(@"风管厚度值输入不合法，格式如：0＜δ≤1.5");

                // Bounds are rounded to 3 decimals and may be equal; neither field changes when
                // the order check fails.
                double leftValue = Math.Round(double.Parse(match.Groups["A"].Value), 3);
                double rightValue = Math.Round(double.Parse(match.Groups["C"].Value), 3);

                if (rightValue >= leftValue)
                {
                    _startThickness = leftValue;
                    _endThickness = rightValue;
                }
                else
                {
                    throw new Exception(@"输入的管道尺寸太大或管道的终止尺寸小于起始尺寸！");
                }
            }
        }

        [DisplayName("保温系数")]
        public double Value
        {
            get
            {
                return _value;
            }
            set
            {
                // The value is rounded to 5 decimals before the check, and zero is accepted.
                value = Math.Round(value, 5);
                if (value >= 0)
                {
                    _value = value;
                }
                else
                    throw new Exception(@"管道的保温系数必须为一个大于0的数值！");
            }
        }
    }

    public class ConduitInsulationMaterialB : DataListManager<ConduitInsulateDataB>
    {
        private string _material = "";
        private string _keyword = "";

        public string Material
        {
            get
            {
                return _material;
            }
            set
            {
                value = value.Trim();
                // Input that is empty or only whitespace throws; otherwise the trimmed text is
                // stored.
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception(@"管道关键字不能为空！");
                }
                _material = value;
            }
        }

        public string Keyword
        {
            get
            {
                return _keyword;
            }
            set
            {
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception(@"管道名称不能为空！");
                }
                _keyword = value;
            }
        }

        /// <summary>
        /// 获取当前管道材料中关联的最大管道厚度
        /// </summary>
        /// <returns></returns>
        public double GetMaxConduitThickness()
        {
            // Both maximum methods start at zero, so an empty list yields 0.
            double maxThickness = 0;
            foreach (ConduitInsulateDataB conduit in Item)
            {
                if (conduit.EndThickness > maxThickness)
                    maxThickness = conduit.EndThickness;
            }
            return maxThickness;
        }

        /// <summary>
        /// 获取当前管道材料中关联的最大管径
        /// </summary>
        /// <returns></returns>
        public double GetMaxConduitDiameter()
        {
            double maxDiameter = 0;
            foreach (ConduitInsulateDataB conduit in Item)
            {
                // The ushort upper bound is widened to double, so the result can be compared with
                // the hanger table's double diameters.
                if (conduit.EndCaliber > maxDiameter)
                    maxDiameter = conduit.EndCaliber;
            }
            return maxDiameter;
        }

        /// <summary>
        /// The constructor trims and assigns the fields directly, so the non-empty checks in the
        /// setters apply only to later assignments. A null argument throws from Trim.
        /// </summary>
        public ConduitInsulationMaterialB(string material,string keyword)
        {
            _material = material.Trim();
            _keyword = keyword.Trim();
        }
    }
}
