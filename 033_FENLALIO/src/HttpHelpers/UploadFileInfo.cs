/*
 * Describes one file for the multipart upload methods: FileNameKey names the form field, FilePath
 * is read, and FileNameValue, the name without extension, is sent as filename.
 */
using System.IO;

namespace HttpHelpers
{
    /// <summary>
    /// 带上传文件参数实体
    /// </summary>
    public class UploadFileInfo
    {
        public UploadFileInfo() { }

        public UploadFileInfo(string fKey, string filePath)
        {
            this.FileNameKey = fKey;
            this.FilePath = filePath;
            this.FileNameValue = Path.GetFileNameWithoutExtension(this.FilePath);
        }

        public string FileNameKey { get; set; }
        public string FileNameValue { get; set; }
        public string FilePath { get; set; }
    }
}
