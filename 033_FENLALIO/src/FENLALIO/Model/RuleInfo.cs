using System.Collections.Generic;

namespace FENLALIO.Model
{
    /// <summary>
    /// Rule document as the client sends or shows it, without the ID, status and audit fields kept
    /// in RuleInfoModel.
    /// </summary>
    public class RuleInfo
    {
        /// <summary>
        /// 规则名字
        /// </summary>
        public string Name { get; set; }
        /// <summary>
        /// 省份
        /// </summary>
        public string Province { get; set; }
        /// <summary>
        /// 专业
        /// </summary>
        public string Major { get; set; }
        /// <summary>
        /// 规则类型
        /// </summary>
        public string RuleType { get; set; }
        /// <summary>
        /// 描述
        /// </summary>
        public string Description { get; set; }
        /// <summary>
        /// 附件
        /// </summary>
        public IList<AnnexFile> AnnexFiles { get; set; }
        /// <summary>
        /// 规则排序号
        /// </summary>
        public int Sort { get; set; }
        /// <summary>
        /// 是否管理平台上传
        /// </summary>
        public bool IsManagePlatformUpload { get; set; }
        /// <summary>
        /// 归属
        /// </summary>
        public string Ascription { get; set; }
    }
}
