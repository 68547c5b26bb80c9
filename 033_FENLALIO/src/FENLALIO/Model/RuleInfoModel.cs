using System;
using System.Collections.Generic;
namespace FENLALIO.Model
{
    /// <summary>
    /// Stored form of a rule: RuleInfo's fields plus key, status, creator and editor details and a
    /// deletion flag.
    /// </summary>
    public class RuleInfoModel
    {
        #region 属性
        /// <summary>
        /// 主键
        /// </summary>
        public string ID { get; set; }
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
        /// 归属
        /// </summary>
        public string Ascription { get; set; }
        /// <summary>
        /// 规则状态
        /// </summary>
        public int RuleStatus { get; set; }
        /// <summary>
        /// 描述
        /// </summary>
        public string Description { get; set; }
        /// <summary>
        /// 附件
        /// </summary>
        public List<AnnexFile> AnnexFiles { get; set; }
        /// <summary>
        /// 是否管理平台上传
        /// </summary>
        public bool IsManagePlatformUpload { get; set; }
        /// <summary>
        /// 规则排序号
        /// </summary>
        public int Sort { get; set; }
        /// <summary>
        /// 创建人员名
        /// </summary>
        public string CreatedUserName { get; set; }
        /// <summary>
        /// 创建人ID
        /// </summary>
        public string CreatedUserID { get; set; }
        /// <summary>
        /// 创建时间
        /// </summary>
        public DateTime CreatedTime { get; set; }
        /// <summary>
        /// 修改人员ID
        /// </summary>
        public string UpdatedUserID { get; set; }
        /// <summary>
        /// 修改人员名
        /// </summary>
        public string UpdatedUserName { get; set; }
        /// <summary>
        /// 修改时间
        /// </summary>
        public DateTime UpdatedTime { get; set; }
        /// <summary>
        /// 是否删除
        /// </summary>
        public bool IsDeleted { get; set; }
        #endregion
    }
}
