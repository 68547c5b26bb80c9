/*
 * Row and table types for pipe painting. ConduitPaintDataB pairs a pipe diameter with a paint
 * factor. ConduitPaintMaterialB holds the rows for one material and keyword and finds the row
 * matching a given pipe. Setters round their input before validating it, so stored diameters and
 * factors have a fixed number of decimals that lookups compare against exactly.
 */
using System;
using System.ComponentModel;

using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 刷漆P油漆工料数据
    /// </summary>
    public class ConduitPaintDataB
    {
        /// <summary>
        /// 管道关联管径
        /// </summary>
        [DisplayName("管道尺寸(mm)")]
        public double Diameter
        {
            get { return _diameter; }
            set
            {
                // Rounded to three places before the check, so 0.0004 rounds to 0 and throws.
                value = Math.Round(value, 3);
                if (value > 0)
                    _diameter = value;
                else
                    throw new Exception("管道管径值必须为大于0的数值！");
            }
        }

        /// <summary>
        /// 刷漆P油漆工料系数
        /// </summary>
        [DisplayName("系数")]
        public double Factor
        {
            get { return _factor; }
            set
            {
                // Rounded to five places; zero is accepted and negatives throw.
                value = Math.Round(value, 5);
                if (value >= 0)
                    _factor = value;
                else
                    throw new Exception("刷漆系数必须为一个大于0的数值！");
            }
        }

        /// <summary>
        /// 关联管径（默认为15mm）
        /// </summary>
        private double _diameter = 15;

        /// <summary>
        /// 刷漆P油漆工料（默认为0.0669）
        /// </summary>
        private double _factor = 0.0669;
    }

    /// <summary>
    /// 管道刷漆P油漆材质对象
    /// </summary>
    public class ConduitPaintMaterialB : DataListManager<ConduitPaintDataB>
    {
        /// <summary>
        /// 配管材质名
        /// </summary>
        public string Material
        {
            get { return _material; }
            set
            {
                // Trimmed before the empty check, so whitespace-only input throws.
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("管道材质名不能为空！");
                }
                _material = value;
            }
        }

        /// <summary>
        /// 管道关键字（自动区分大小写）
        /// </summary>
        public string Keyword
        {
            get { return _keyword; }
            set
            {
                value = value.Trim();
                // Same trim-then-reject rule as Material.
                if (string.IsNullOrEmpty(value)) {
                    throw new Exception("管道关键字不能为空！");
                }
                _keyword = value;
            }
        }

        /// <summary>
        /// 材质
        /// </summary>
        private string _material = "";

        /// <summary>
        /// 配管关键字（区分大小写）
        /// </summary>
        private string _keyword = "";
        
        /// <summary>
        /// 实例化一个对象
        /// </summary>
        /// <param name="material">管道材质</param>
        public ConduitPaintMaterialB(string material, string keyword)
        {
            // Trims without the setters' non-empty check.
            _material = material.Trim();
            _keyword = keyword.Trim();
        }

        public ConduitPaintDataB GetPaintParam(Pipe pipeComponent)
        {
            // Returns the first row whose Diameter equals the pipe's diameter exactly; stored
            // diameters have at most three decimals, so a pipe diameter with more decimals finds
            // no row.
            foreach (ConduitPaintDataB paintData in Item)
            {
                // Seamless steel pipe (无缝钢管) is matched on outside diameter, every other material
                // on nominal diameter.
                if (pipeComponent.Material == "无缝钢管")
                {
                    if (pipeComponent.OutsideDiameter == paintData.Diameter)
                        return paintData;
                }
                else
                {
                    if (pipeComponent.NormalDiameter == paintData.Diameter)
                        return paintData;
                }
            }
            // Null makes ConduitPaintManagerB.Calculate use its circumference formula.
            return null;
        }
    }
}
