/*
 * One support-frame row: a pipe diameter in millimetres and its conversion factor, sortable by
 * diameter. PipeHangerManagerB stores these rows keyed by diameter and reads the factor for an
 * exactly matching pipe.
 */
using System;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 电气配管敷设工料计算数据
    /// </summary>
    public class PipeHangerDataB : System.IComparable<PipeHangerDataB>
    {
        /// <summary>
        /// 公称管径
        /// </summary>
        [DisplayName("管径(mm)")] 
        [Description("适用当前支架系数的配管管径值，单位：mm")]
        public double Diameter
        {
            get { return _diameter; }
            set
            {
                // Rounded to three places and must stay above zero; the manager uses the rounded
                // value as the key.
                value = Math.Round(value, 3);
                if (value > 0)
                    _diameter = value;
                else
                    throw new Exception("配管管径必须为大于0的数值！");
            }
        }

        /// <summary>
        /// 管径对应的支架系数
        /// </summary>
        [DisplayName("系数")]
        [Description("适用当前管径的支架换算系数")]
        public double Factor
        {
            get { return _factor; }
            set
            {
                // Rounded to five places; zero is allowed and negatives throw.
                value = Math.Round(value, 5);
                if (value < 0)
                    throw new Exception("配管支架系数不能小于0！");
                _factor = value;
            }
        }

        /// <summary>
        /// 配管管径（默认为15mm）
        /// </summary>
        private double _diameter = 15;

        /// <summary>
        /// 配管系数（默认为0.1490）
        /// </summary>
        private double _factor = 0.149;

        /// <summary>
        /// 输出格式为：{配管管径，系数}
        /// </summary>
        public override string ToString()
        {
            // The default values give "[15,0.149]".
            return "[" + _diameter.ToString() + "," + _factor.ToString() + "]";
        }

        int IComparable<PipeHangerDataB>.CompareTo(PipeHangerDataB other)
        {
            // Orders by diameter only; two rows with the same diameter compare equal whatever
            // their factors.
            return _diameter.CompareTo(other._diameter);
        }
    }
}
