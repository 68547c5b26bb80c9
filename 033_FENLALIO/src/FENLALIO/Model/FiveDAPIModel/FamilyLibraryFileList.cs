using FENLALIO.Model.FiveDAPIModel;
using System;

namespace FENLALIO.Model.FiveDAPIModel
{
    /// <summary>
    /// Response wrapper for the family library file listing. Read Status and Message before Data,
    /// because Data can be null when nothing is returned.
    /// </summary>
    public class FamilyLibraryFileList
    {
        /// <summary>
        /// 操作结果
        /// </summary>
        public int Status { get; set; }

        /// <summary>
        /// 日志ID
        /// </summary>
        public string LogId { get; set; }

        /// <summary>
        /// 提示信息
        /// </summary>
        public string Message { get; set; }

        /// <summary>
        /// 服务器时间
        /// </summary>
        public DateTime ServerTime { get; set; }

        /// <summary>
        /// 数据
        /// </summary>
        public FamilyLibraryFileListData Data { get; set; }
    }
}
