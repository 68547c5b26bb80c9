namespace FENLALIO.Model
{
    /// <summary>
    /// Chunk progress for one file; property names are lowercase, so Newtonsoft.Json's default
    /// case-insensitive matching binds them to the reply fields.
    /// </summary>
    public class FileData
    {
        /// <summary>
        /// 当前处于第几块
        /// </summary>
        public int chunk { get; set; }

        public bool completed { get; set; }
        /// <summary>
        /// 每一份文件存储信息
        /// </summary>
        public FileInfo file { get; set; }

    }
    /// <summary>
    /// This FileInfo is a different type from System.IO.FileInfo; files importing both namespaces
    /// must qualify the name.
    /// </summary>
    public class FileInfo
    {
        public string ID { get; set; }
        public string MD5 { get; set; }
        /// <summary>
        /// 文件名称
        /// </summary>
        public string Name { get; set; }
        /// <summary>
        /// 文件大小
        /// </summary>
        public double FileSize { get; set; }
        /// <summary>
        /// 文件类型
        /// </summary>
        public string FileType { get; set; }
    }
}
