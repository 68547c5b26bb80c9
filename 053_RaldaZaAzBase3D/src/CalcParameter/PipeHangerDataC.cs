/*
 * Per-component support settings for the formula-based hanger calculation: steel weight per
 * support, support spacing and drop height to the ceiling, tied to a component property id and
 * name through ExternalConvertParam. PipeHangerManagerC looks these up by property id and
 * substitutes them into its formula. When none is stored, it falls back to a fresh instance with
 * the default values.
 */
using System;
using System.ComponentModel;
using RaldaZa.AzBase3D.BaseData;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 电气配管敷设工料计算数据
    /// </summary>
    public class PipeHangerDataC : ExternalConvertParam
    {
        /// <summary>
        /// 参数值是否都是默认值
        /// </summary>
        [Browsable(false)]
        public override bool IsDefault
        {
            get
            {
                // Exact double comparison works because the setters round their input; e.g.
                // setting 1.500001 stores 1.5, which still counts as the default.
                if (_steelWeight == 0.617 && _spacing == 1.5 && _toCeilingDistance == 0.6)
                    return true;
                return false;
            }
        }

        /// <summary>
        /// 配管构件名称
        /// </summary>
        [DisplayName("配管")]
        public override string Name
        {
            // Re-declared only to give the base name a display label.
            get { return base.Name; }
        }

        /// <summary>
        /// 支吊架型钢质量（默认为0.617）
        /// </summary>
        [DisplayName("支吊架型钢质量(kg)")]
        public double SteelWeight
        {
            get { return _steelWeight; }
            set
            {
                // Weight and spacing are rounded to five places and must stay above zero.
                value = Math.Round(value, 5);
                if (value > 0)
                    _steelWeight = value;
                else
                    throw new Exception("配管支吊架型钢质量必须为大于0的数值！");
            }
        }

        /// <summary>
        /// 支吊架间距（默认为1.5m）
        /// </summary>
        [DisplayName("支吊架间距(m)")]
        public double Spacing
        {
            get { return _spacing; }
            set
            {
                value = Math.Round(value, 5);
                if (value > 0)
                    _spacing = value;
                else
                    throw new Exception("支吊架间距值必须为大于0的数值！");
            }
        }

        /// <summary>
        /// 配管距顶板距离（默认为0.6m）
        /// </summary>
        [DisplayName("梁高或配管距顶板距离(m)")]
        public double ToCeilingDistance
        {
            get { return _toCeilingDistance; }
            set
            {
                // Rounded to three places, unlike the other two values, and must stay above zero.
                value = Math.Round(value, 3);
                if (value > 0)
                    _toCeilingDistance = value;
                else
                    throw new Exception("梁高或配管距顶板距离必须为大于0的数值！");
            }
        }

        /// <summary>
        /// 配管支吊架型钢质量（默认为0.617）
        /// </summary>
        private double _steelWeight = 0.617;

        /// <summary>
        /// 配管支吊架间距（默认为1.5）
        /// </summary>
        private double _spacing = 1.5;

        /// <summary>
        /// 配管支吊架距顶板距离（默认为0.6）
        /// </summary>
        private double _toCeilingDistance = 0.6;

        /// <summary>
        /// New instances start with the default values, so IsDefault is true until a setter changes
        /// one.
        /// </summary>
        public PipeHangerDataC(int propertyId, string pipeName)
            :base(propertyId,pipeName)
        { 
        }
    }
}
