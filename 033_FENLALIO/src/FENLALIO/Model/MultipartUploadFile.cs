using System;

namespace FENLALIO.Model
{
    /// <summary>
    /// Server reply to an upload request; Status codes are documented on the property below.
    /// </summary>
    public class MultipartUploadFile
    {
        /// <summary>
        /// 保存状态
        /// 1>1表示成功
        /// 2>2表示失败，服务器返回错误信息
        /// 3>3表示客户端数据提交异常，解析失败
        /// 4>4表示服务器发生意外崩溃
        /// </summary>
        public int Status { get; set; }
        /// <summary>
        /// 存储唯一ID
        /// </summary>
        public string LogId { get; set; }
        /// <summary>
        /// 存储消息
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// 服务器时间
        /// </summary>
        public DateTime ServerTime { get; set; }

        /// <summary>
        /// Per-file details of the upload, including which chunk was handled.
        /// </summary>
        public FileData Data { get; set; }
    }
}
