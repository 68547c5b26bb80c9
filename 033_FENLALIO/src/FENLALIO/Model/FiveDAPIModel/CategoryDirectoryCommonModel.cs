using System;

namespace FENLALIO.Model.FiveDAPIModel
{
    /// <summary>
    /// 通用返回数据模型
    /// </summary>
    public class CategoryDirectoryCommonModel
    {
        /// <summary>
        /// 返回状态 1 成功， 0 失败
        /// </summary>
        public int Status { get; set; }
        /// <summary>
        /// 返回操作ID
        /// </summary>
        public string LogId { get; set; }
        /// <summary>
        /// 返回提示信息
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// 返回 UTC 系统时间
        /// </summary>
        public DateTime ServerTime { get; set; }
        /// <summary>
        /// 返回数据信息
        /// </summary>
        public object Data { get; set; }

    }
    /// <summary>
    /// 五大分级库 返回 登录账号先关信息数据模型
    /// </summary>
    public class CategoryDirectoryDataModel
    {
        /// <summary>
        /// 返回状态 1 成功， 0 失败
        /// </summary>
        public int Status { get; set; }
        /// <summary>
        /// 返回操作ID
        /// </summary>
        public string LogId { get; set; }
        /// <summary>
        /// 返回提示信息
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// 返回 UTC 系统时间
        /// </summary>
        public DateTime ServerTime { get; set; }
        /// <summary>
        /// 返回数据信息
        /// </summary>
        public CategoryDirectoryInfo Data { get; set; }
    }

}
