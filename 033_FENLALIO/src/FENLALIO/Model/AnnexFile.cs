namespace FENLALIO.Model
{
    /// <summary>
    /// 系统业务附件
    /// </summary>
    public class AnnexFile
    {
        /// <summary>
        /// 编号
        /// </summary>
        public string ID { get; set; }

        /// <summary>
        /// Stored as text, so the digest's letter case and encoding must match whatever it is
        /// compared with.
        /// </summary>
        public string MD5 { get; set; }

        /// <summary>
        /// 附件名称
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// 文件后缀
        /// </summary>
        public string Suffix { get; set; }

        /// <summary>
        /// 文件类型(PDF/IMG/RAR/DOCX/XLSX/OTHER)
        /// </summary>
        public object FileType { get; set; }

        /// <summary>
        /// 文件大小
        /// </summary>
        public double FileSize { get; set; }

        /// <summary>
        /// Kept as a string; no date parsing or time zone is applied in this class.
        /// </summary>
        public string CreatedTime { get; set; }

        /// <summary>
        /// Typed as object, so it accepts a JSON string, number or null without failing to
        /// deserialize.
        /// </summary>
        public object DBName { get; set; }

        public int Classification { get; set; }
    }
}
