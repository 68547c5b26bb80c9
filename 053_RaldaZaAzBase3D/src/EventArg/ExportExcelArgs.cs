/*
 * Holds the options for an Excel export as settable properties. The constructor gives the
 * defaults: xls format, grouping by system, most optional outputs switched on, and fixed row-fill
 * and border colors.
 */
using System.Drawing;

namespace RaldaZa.AzBase3D.EventArg
{
    public class ExportExcelArgs
    {
        /// <summary>
        /// 文档版本，只有在用户生成xlsx文档时才使用此参数
        /// </summary>
        public ExcelFileVersion FileVersion { get; set; }

        /// <summary>
        /// 是否输出报表空白行
        /// </summary>
        public bool InputEmptyReport { get; set; }

        /// <summary>
        /// 是否输出标记颜色
        /// </summary>
        public bool InputTagColor { get; set; }

        /// <summary>
        /// 是否输出物理量
        /// </summary>
        public bool InputPhysicalQuantity { get; set; }

        /// <summary>
        /// 是否计算综合工程量
        /// </summary>
        public bool InputSumQuantity { get; set; }

        /// <summary>
        /// 是否输出预算定额
        /// </summary>
        public bool InputBillQuotaQuantity { get; set; }

        /// <summary>
        /// 奇数行填充颜色
        /// </summary>
        public Color OddRowColor { get; set; }

        /// <summary>
        /// 边框颜色
        /// </summary>
        public Color BorderColor { get; set; }

        /// <summary>
        /// 是否按系统分组
        /// </summary>
        public bool IsGroupBySystem { get; set; }

        public ExportExcelArgs()
        {
            // Defaults to the xls format; by the property remark, the version only matters when an
            // xlsx document is produced.
            FileVersion = ExcelFileVersion.Excel2003_xls;
            // InputEmptyReport is not assigned, so blank report rows stay off (bool default false)
            // unless the caller turns them on.
            InputTagColor = true;
            InputPhysicalQuantity = true;
            InputSumQuantity = true;
            InputBillQuotaQuantity = true;
            // The three-argument FromArgb makes both colors fully opaque (alpha 255): a light
            // orange odd-row fill and a green border.
            OddRowColor = Color.FromArgb(255, 204, 153);
            BorderColor = Color.FromArgb(51, 153, 102);
            IsGroupBySystem = true;
        }
    }
}
