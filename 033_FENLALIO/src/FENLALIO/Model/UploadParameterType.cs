/*
 * Carries the settings for one upload request as plain properties with no behaviour: the target
 * address, the form field for the file, the stream to send, extra form values, and the identifiers
 * and segment fields a file server needs.
 */
using Newtonsoft.Json;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Text;

namespace FENLALIO.Model
{
    public class UploadParameterType
    {
        public string Url { get; set; }
        public string FileNameKey { get; set; }
        public string FileNameValue { get; set; }
        public Encoding Encoding { get; set; }
        public Stream UploadStream { get; set; }
        /// <summary>
        /// Being a dictionary, it holds each form field name at most once, so setting an existing
        /// key replaces its value.
        /// </summary>
        public Dictionary<string, string> PostParameters { get; set; }

        /// <summary>
        /// 文件服务器参数：文件MD5、源文件名、存储桶、任务ID、通讯ID、签名密码、用户与数据库编号、账户类型，
        /// 分段上传的大小、段数与段号
        /// </summary>
        public string MD5 { get; set; }
        public string SourceName { get; set; }
        public string Bucket { get; set; }
        public string OId { get; set; }
        public string TaskId { get; set; }
        public string CommKeyID { get; set; }
        public string SignPassWord { get; set; }
        public int NumId { get; set; }
        public int DataBaseNumber { get; set; }
        public int type { get; set; }
        public int size { get; set; }
        public int count { get; set; }
        public int index { get; set; }
    }
}
