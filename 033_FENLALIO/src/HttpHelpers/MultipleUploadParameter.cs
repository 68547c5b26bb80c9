using System.Collections.Generic;
using System.Text;

namespace HttpHelpers
{
    /// <summary>
    /// 文件上传请求参数
    /// </summary>
    public class MultipleUploadParameter
    {
        /// <summary>
        /// 目标上传服务器URL
        /// </summary>
        public string Url { get; set; }

        /// <summary>
        /// 目标上传文件参数,多个文件分别对应UploadFileInfo
        /// </summary>
        public List<UploadFileInfo> FileList { get; set; }

        /// <summary>
        /// 上传请求编码方式:utf-8
        /// </summary>
        public Encoding Encoding { get; set; }

        /// <summary>
        /// 上传的Body参数序列化为Key/value的格式的字典数组
        /// </summary>
        public Dictionary<string, string> PostParameters { get; set; }
    }
}
