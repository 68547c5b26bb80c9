/*
 * Data types for the insulation tables. ConduitInsulateDataB is one cell holding a pipe caliber
 * range, an insulation thickness range and a coefficient. ConduitInsulationMaterialB is an ordered
 * list of such cells under a material name and keyword. Ranges are set as text through SizeRange
 * and ThicknessRange, which parse them into the numeric bounds the manager's calculation compares
 * against. The bounds have private setters, so within this class the two text properties are the
 * only way to change them.
 */
using System;
using System.ComponentModel;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 管保温工料数据
    /// </summary>
    public class ConduitInsulateDataB
    {
        /// <summary>
        /// 管道规格区间的分类
        /// </summary>
        [DisplayName("管道规格区间分类")]
        [Description("管道保温工料应用的管道规格区间分类")]
        public CrossSectionSizType SizeType { get; set; }

        /// <summary>
        /// 管道规格范围
        /// </summary>
        [DisplayName("管道规格范围")]
        [Description("适用的管道规格范围值，合法范围为[1,99999]")]
        public string SizeRange
        {
            get
            {
                // Formats the bounds as "start＜d≤end"; a cell whose range was never set shows
                // "0＜d≤0".
                return StartCaliber.ToString() + "＜d≤" + EndCaliber.ToString();
            }
            set
            {
                string valueStr = value.Trim();
                // Text that stops right after ＜d≤ has no end value and is rejected before
                // splitting.
                if (valueStr.EndsWith("＜d≤"))
                {
                    throw new Exception("管保温工料配置文件，管径值设置不合法，原因：管径区间格式设置不合法！");
                }

                // Exactly one ≤ is required; the left part becomes the start bound and the right
                // part the end bound.
                string[] splitArray = valueStr.Split('≤');
                if (splitArray.Length != 2)
                {
                    throw new Exception("管保温工料配置文件，管径值设置不合法，原因：管径区间格式设置不合法！");
                }

                double startNum;
                // Every ＜ is removed from the left part and it is trimmed; whatever remains must
                // parse as a plain number.
                if (!double.TryParse(splitArray[0].Replace("＜", "").Trim(), out startNum))
                {
                    throw new Exception("管保温工料配置文件，板厚值设置不合法，原因：区间"+splitArray[0]+" 解析错误！");
                }

                double endNum;
                if (!double.TryParse(splitArray[1].Trim(), out endNum))
                {
                    throw new Exception("管保温工料配置文件，板厚值设置不合法，原因：区间" + splitArray[1] + " 解析错误！");
                }

                // Accepts 0 ≤ start < end < 100000; e.g. start 50 with end 25, or an end of
                // 100000, throws.
                if (!(0 <= startNum && startNum < endNum && endNum < 100000))
                {
                    throw new Exception("管保温工料配置文件，板厚值设置不合法，原因：当前设置区间不符合要求" + "0＜d≤100000" + "，" + value.Trim());
                }
                // Bounds are assigned only after every check passes, so a rejected value leaves
                // the previous range in place.
                StartCaliber = startNum;
                EndCaliber = endNum;
            }
        }

        /// <summary>
        /// 厚度区间
        /// </summary>
        [DisplayName("管壁厚度区间")]
        [Description("管保温工料，管壁厚度设置"+"0＜δ≤100000")]
        public string ThicknessRange
        {
            get
            {
                return StartThickness.ToString() + "＜δ≤" + EndThickness.ToString();
            }
            set
            {
                string valueStr = value.Trim();
                // Thickness text goes through the same steps as SizeRange, with ＜δ≤ as the marker.
                if (valueStr.EndsWith("＜δ≤"))
                {
                    throw new Exception("管保温工料配置文件，板厚值设置不合法，原因：管壁厚度" + valueStr + "区间格式设置不正确！");
                }

                string[] splitArray = valueStr.Split('≤');
                if (splitArray.Length != 2)
                {
                    throw new Exception("管保温工料配置文件，板厚值设置不合法，原因：管壁厚度" + valueStr + "区间格式设置不正确！");
                }

                double startNum;
                if (!double.TryParse(splitArray[0].Replace("＜", "").Trim(), out startNum))
                {
                    throw new Exception("管保温工料配置文件，管壁厚度值设置不合法，原因：区间" + splitArray[0] + " 解析错误！");
                }

                double endNum;
                if (!double.TryParse(splitArray[1].Trim(), out endNum))
                {
                    throw new Exception("管保温工料配置文件，管壁厚度值设置不合法，原因：区间" + splitArray[1] + " 解析错误！");
                }

                // Here the end may reach 100000 inclusive; the start must still be at least 0 and
                // below the end.
                if (!(0 <= startNum && startNum < endNum && endNum <= 100000))
                {
                    throw new Exception("管保温工料配置文件，管壁厚度值设置不合法，原因：当前设置区间不符合要求" +  "0＜δ≤100000" + "，" + value.Trim() + "！");
                }
                StartThickness = startNum;
                EndThickness = endNum;
            }
        }

        /// <summary>
        /// 工料系数
        /// </summary>
        [DisplayName(Conts.COLUMN_COEFFICIENT)]
        [Description("管道规格及壁厚所表示的区间的工料系数")]
        public double Value { get; set; }

        /// <summary>
        /// 开始标称内径（默认为0）
        /// </summary>
        [Browsable(false)]
        public double StartCaliber { get; private set; }

        /// <summary>
        /// 结束标称内径（默认为0）
        /// </summary>
        [Browsable(false)]
        public double EndCaliber { get; private set; }

        /// <summary>
        /// 开始公称厚度（默认为0）
        /// </summary>
        [Browsable(false)]
        public double StartThickness { get; private set; }

        /// <summary>
        /// 结束公称厚度（默认为0）
        /// </summary>
        [Browsable(false)]
        public double EndThickness { get; private set; }
    }

    /// <summary>
    /// 管道保温材质对象
    /// </summary>
    public class ConduitInsulationMaterialB : DataListManager<ConduitInsulateDataB>
    {
        /// <summary>
        /// 配管材质名
        /// </summary>
        [DisplayName("材质名")]
        [Description("管道保温材质，合法字符格式为GB/T **（任意位数数字及/）且满足非空")]
        public string Material
        {
            get { return _material; }
            set
            {
                // Trimmed before the empty check, so whitespace-only names throw; a null value
                // throws NullReferenceException from Trim.
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("管道保温材质名不能为空！");
                }
                _material = value;
            }
        }

        /// <summary>
        /// 管道关键字（自动区分大小写）
        /// </summary>
        [DisplayName("关键字")]
        [Description("管道保温材质，材质关键字")]
        public string Keyword
        {
            get { return _keyword; }
            set
            {
                // Same trim-then-reject rule as Material.
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("管道保温关键字不能为空！");
                }
                _keyword = value;
            }
        }

        /// <summary>
        /// 材质
        /// </summary>
        private string _material = "";

        /// <summary>
        /// 配管关键字
        /// </summary>
        private string _keyword = "";

        /// <summary>
        /// 实例化一个对象
        /// </summary>
        /// <param name="material">电气配管材质</param>
        /// <param name="keyword">配管关键字</param>
        public ConduitInsulationMaterialB(string material, string keyword)
        {
            // The constructor trims but skips the setters' non-empty check; the manager's reader
            // filters out empty names before calling it.
            _material = material.Trim();
            _keyword = keyword.Trim();
        }
    }
}
