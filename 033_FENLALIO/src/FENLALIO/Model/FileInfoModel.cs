using System;

namespace FENLALIO.Model
{
    /// <summary>
    /// Unlike AnnexFile, this record carries a direct download address and typed string audit
    /// fields.
    /// </summary>
    public class FileInfoModel
    {
        /// <summary>
        /// 文件唯一ID
        /// </summary>
        public string ID { get; set; }

        /// <summary>
        /// 文件名带后缀名
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// 文件后缀名
        /// </summary>
        public string Suffix { get; set; }

        /// <summary>
        /// 文件可访问地址(可直接访问下载)
        /// </summary>
        public string FileUrl { get; set; }

        /// <summary>
        /// md5值
        /// </summary>
        public string MD5 { get; set; }

        /// <summary>
        /// 文件大小
        /// </summary>
        public double Length { get; set; }

        /// <summary>
        /// 文件类型
        /// </summary>
        public string ContentType { get; set; }

        /// <summary>
        /// 排序
        /// </summary>
        public int Sort { get; set; }

        /// <summary>
        /// 创建人
        /// </summary>
        public string CreatedUserID { get; set; }

        /// <summary>
        /// 创建人名称
        /// </summary>
        public string CreatedUserName { get; set; }

        /// <summary>
        /// 创建时间
        /// </summary>
        public string CreatedTime { get; set; }

        /// <summary>
        /// 更新时间
        /// </summary>
        public string UpdatedTime { get; set; }

        /// <summary>
        /// 更新人ID
        /// </summary>
        public string UpdatedUserID { get; set; }

        /// <summary>
        /// 更新人名称
        /// </summary>
        public string UpdatedUserName { get; set; }

        /// <summary>
        /// Typed as object, so any JSON value is accepted; callers must check its runtime type
        /// before use.
        /// </summary>
        public object Type { get; set; }

        /// <summary>
        /// 文件服务器已有此文件时为真，FileId为其文件ID
        /// </summary>
        public bool IsSuccess { get; set; }
        public string FileId { get; set; }
    }
}
